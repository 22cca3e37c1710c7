' Reads and maintains received-payment records. Logical book names are turned into physical table
' names by a CLS_MAESTRA lookup, and those names are put into SQL text. Three methods install
' stored procedures from resource scripts: they replace placeholder tokens with the resolved table
' names, and when a procedure of that name already exists they switch CREATE to ALTER. The other
' methods read payments, related documents, invoice XML and credit notes by number, UUID or RFC,
' and SuprimirPago marks a payment and its linked rows as removed by negating NUM_DOC in one
' transaction. Each public method builds its own CLS_MAESTRA from this object's ConnectionString,
' so calls share no state beyond that string.
Imports LORVAVEX.PROCNASA.DataAccess
Imports System.Text
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace DataLayer.Complementos
    Partial Public Class CLS_RecepcionPagosDAO
        Inherits CLS_BaseDataObject

#Region " Propiedades "
        ''' <summary>
        ''' Logical book name of the payment header, resolved on demand into a physical table name;
        ''' each numbered constant below follows the same constant, shared property and header-table
        ''' property pattern.
        ''' </summary>
        Private Const m_BookName As String = "RecepcionPagos"
        Public Shared ReadOnly Property BookName As String
            Get
                Return m_BookName
            End Get
        End Property

        ''' <summary>
        ''' Re-resolved on every read and never cached. It returns String.Empty when the global
        ''' configuration or this object's connection string is missing.
        ''' </summary>
        Private ReadOnly Property m_HeaderTableName() As String
            Get
                Return GetHeaderTableName(BookName)
            End Get
        End Property

        ''' <summary>
        ''' Payment book: rows keyed by NUM_DOC that carry ComprobanteBookId, ComprobanteId,
        ''' CuentaPago, fechapago, RFC and NoDeControl, which the methods below query.
        ''' </summary>
        Private Const m_BookName2 As String = "RecepcionPagosPago"
        Public Shared ReadOnly Property BookName2 As String
            Get
                Return m_BookName2
            End Get
        End Property

        Private ReadOnly Property m_HeaderTableName2() As String
            Get
                Return GetHeaderTableName(BookName2)
            End Get
        End Property

        ''' <summary>
        ''' Related-document book: each row points to a payment through OperacionID (the payment's
        ''' NUM_DOC) and to an invoice through IdDocumento (the invoice UUID).
        ''' </summary>
        Private Const m_BookName3 As String = "RecepcionPagosDoctoRelacionado"
        Public Shared ReadOnly Property BookName3 As String
            Get
                Return m_BookName3
            End Get
        End Property

        Private ReadOnly Property m_HeaderTableName3() As String
            Get
                Return GetHeaderTableName(BookName3)
            End Get
        End Property
        Private Const m_BookName4 As String = "RecepcionPagosImpuestos"
        Public Shared ReadOnly Property BookName4 As String
            Get
                Return m_BookName4
            End Get
        End Property

        Private ReadOnly Property m_HeaderTableName4() As String
            Get
                Return GetHeaderTableName(BookName4)
            End Get
        End Property

        Private Const m_BookName5 As String = "RecepcionPagosRetencion"
        Public Shared ReadOnly Property BookName5 As String
            Get
                Return m_BookName5
            End Get
        End Property

        Private ReadOnly Property m_HeaderTableName5() As String
            Get
                Return GetHeaderTableName(BookName5)
            End Get
        End Property

        Private Const m_BookName6 As String = "RecepcionPagosTraslado"
        Public Shared ReadOnly Property BookName6 As String
            Get
                Return m_BookName6
            End Get
        End Property

        Private ReadOnly Property m_HeaderTableName6() As String
            Get
                Return GetHeaderTableName(BookName6)
            End Get
        End Property

        ''' <summary>
        ''' Folio book that GetNotasCreditoByUUUID scans; its rows carry a BookId naming another
        ''' book to search.
        ''' </summary>
        Private Const m_BookName7 As String = "Efact_Folios"
        Public Shared ReadOnly Property BookName7 As String
            Get
                Return m_BookName7
            End Get
        End Property

        Private ReadOnly Property m_HeaderTableName7() As String
            Get
                Return GetHeaderTableName(BookName7)
            End Get
        End Property
#End Region

#Region " Funciones y Procedimientos "

        ''' <summary>
        ''' Returns an empty string unless both the global CONFIG object and this object's
        ''' ConnectionString are present. The CLS_MAESTRA created here is not given a
        ''' ConnectionString, unlike the public methods, which set one before each lookup.
        ''' </summary>
        Private Function GetHeaderTableName(ByVal book As String) As String
            Dim htable As String = String.Empty

            If Not LORVAVEX.PROCNASA.[GLOBAL].CONFIG Is Nothing AndAlso Not String.IsNullOrEmpty(Me.ConnectionString) Then
                Dim oDAO As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                htable = oDAO.GetHeaderTableName(book)
            End If

            Return htable
        End Function

        ''' <summary>
        ''' Looks for any object in the SQL Server sysobjects catalog with this exact name and gets
        ''' 1 or 0, which the Boolean return converts. The match is by name only, so an object of
        ''' any type with that name counts as present. Any error is rethrown as a new Exception that
        ''' keeps only the message.
        ''' </summary>
        Private Function VerifyIfStoredExist(ByVal StoredName As String) As Boolean
            Try
                Dim strScript As New System.Text.StringBuilder
                strScript.AppendLine("IF EXISTS (SELECT * FROM sysobjects WHERE name='" & StoredName & "') BEGIN")
                strScript.AppendLine("SELECT 1")
                strScript.AppendLine("END")
                strScript.AppendLine("ELSE BEGIN")
                strScript.AppendLine("SELECT 0")
                strScript.AppendLine("END")
                Return SqlHelper.ExecuteScalar(strScript.ToString, Me.ConnectionString)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Installs SP_VALIDANET_PAGOS_RECIBIDOS from its resource script after putting the
        ''' resolved names of the payment, related-document and two pre-register tables into the
        ''' script. The procedure is created on first run and altered on later runs.
        ''' </summary>
        Public Sub GetStoredProcedurePagosR()
            Dim query As String = My.Resources.SP_VALIDANET_PAGOS_RECIBIDOS

            Dim oMaestraDAO As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            oMaestraDAO.ConnectionString = Me.ConnectionString

            Dim booknamePagosP As String = oMaestraDAO.GetHeaderTableName(BookName2) 'eFact_Rec-pagosP09
            Dim booknamePagosR As String = oMaestraDAO.GetHeaderTableName(BookName3) 'eFact_Rec-pagosR09
            Dim booknamePreRECPAG09 As String = oMaestraDAO.GetHeaderTableName("eFact_SRECPAG09") 'eFact_SRECPAG09
            Dim booknamePreRECFACT As String = oMaestraDAO.GetHeaderTableName("eFact_ReceivedCFD") '"eFact_ReceivedCFD" 

            ' Both branches make the same replacements. Only the existing-procedure branch changes
            ' CREATE PROCEDURE to ALTER PROCEDURE, so a rerun redefines the procedure instead of
            ' failing on a duplicate name. String.Replace is case-sensitive and replaces every
            ' occurrence in order, so only exact-case tokens change, and a name put in by an
            ' earlier replacement would itself be rewritten if it contained a later token.
            If Not VerifyIfStoredExist("SP_VALIDANET_PAGOS_RECIBIDOS") Then

                query = query.Replace("PagosP", booknamePagosP)
                query = query.Replace("PagosR", booknamePagosR)
                query = query.Replace("PreRECPAG", booknamePreRECPAG09)
                query = query.Replace("PreRECFACT", booknamePreRECFACT)

                SqlHelper.ExecuteNonQuery(query, Me.ConnectionString)

            Else
                query = query.Replace("PagosP", booknamePagosP)
                query = query.Replace("PagosR", booknamePagosR)
                query = query.Replace("PreRECPAG", booknamePreRECPAG09)
                query = query.Replace("PreRECFACT", booknamePreRECFACT)
                ' Only the exact upper-case text "CREATE PROCEDURE" is swapped; any other spelling
                ' in the script would still try to create the procedure.
                query = query.Replace("CREATE PROCEDURE", "ALTER PROCEDURE")

                SqlHelper.ExecuteNonQuery(query, Me.ConnectionString)

            End If

        End Sub

        ''' <summary>
        ''' Returns the first active payment with this control number. It returns Nothing when none
        ''' matches; errors are passed on. num_doc &gt; 0 hides payments removed by SuprimirPago.
        ''' Quotes are doubled so the value stays inside the SQL literal.
        ''' </summary>
        Public Function GetPagoByNoDeControl(NoDeControl As String) As CLS_Pago
            Dim oPago As CLS_Pago = Nothing

            Try
                '-- Obtiene el BookId del libro de cabecera de los pagos.
                '-- ------------------------------------------------------------------------------
                Dim oMaestraDAO As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                oMaestraDAO.ConnectionString = Me.ConnectionString

                ' An empty name means the payment book is not configured; the query is then
                ' skipped and the method returns Nothing.
                Dim headerTableName As String = oMaestraDAO.GetHeaderTableName(m_BookName2)

                If Not String.IsNullOrEmpty(headerTableName) Then
                    Dim query As String = String.Format("Select * from {0} where NoDeControl = '{1}' and num_doc>0", headerTableName, If(NoDeControl, "").Replace("'", "''"))
                    Dim dt As DataTable = ExecuteDatatable(query, Nothing, Nothing)

                    If (Not dt Is Nothing AndAlso dt.Rows.Count > 0) Then
                        ' Only the first row is mapped. The query has no ORDER BY, so when several
                        ' active payments share a control number, which one is returned depends on
                        ' the server.
                        oPago = GetEntityObject2(dt.Rows(0))
                    End If
                End If
            Catch ex As Exception
                Throw ex
            End Try


            Return oPago
        End Function

        ''' <summary>
        ''' Installs or alters SP_RPT_PAGOS_SUB the same way. The script's ConFac and GralConfig
        ''' tokens both receive the general-configuration table, ControlF receives the folio table
        ''' and DBCLI receives the client table.
        ''' </summary>
        Public Sub GetStoredProcedureSub()

            Dim query As String = My.Resources.SP_RPT_PAGOS_SUB

            Dim oMaestraDAO As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            oMaestraDAO.ConnectionString = Me.ConnectionString

            Dim booknamePagosP As String = oMaestraDAO.GetHeaderTableName(BookName2) 'eFact_Rec-pagosP09
            Dim booknamePagosR As String = oMaestraDAO.GetHeaderTableName(BookName3) 'eFact_Rec-pagosR09
            Dim configFact As String = oMaestraDAO.GetHeaderTableName("eFact_GralConfig")
            Dim FolioPoli As String = oMaestraDAO.GetHeaderTableName("efact_Folios")
            Dim TableClientName As String = oMaestraDAO.GetHeaderTableName("eclient")

            If Not VerifyIfStoredExist("SP_RPT_PAGOS_SUB") Then

                query = query.Replace("PagosP", booknamePagosP)
                query = query.Replace("PagosR", booknamePagosR)
                query = query.Replace("ConFac", configFact)
                query = query.Replace("ControlF", FolioPoli)
                query = query.Replace("GralConfig", configFact)
                query = query.Replace("DBCLI", TableClientName)

                SqlHelper.ExecuteNonQuery(query, Me.ConnectionString)

            Else
                query = query.Replace("PagosP", booknamePagosP)
                query = query.Replace("PagosR", booknamePagosR)
                query = query.Replace("ConFac", configFact)
                query = query.Replace("ControlF", FolioPoli)
                query = query.Replace("GralConfig", configFact)
                query = query.Replace("DBCLI", TableClientName)
                query = query.Replace("CREATE PROCEDURE", "ALTER PROCEDURE")

                SqlHelper.ExecuteNonQuery(query, Me.ConnectionString)

            End If

        End Sub

        ''' <summary>
        ''' Installs or alters SP_PagosFacturak from the rpt_PagosFacturas resource. The return
        ''' value is never assigned, so the method returns Nothing on success, and errors reach the
        ''' caller.
        ''' </summary>
        Public Overridable Function GetStoredProcedureScript() As String

            Dim retVal As String = Nothing

            Try
                Dim strScript As String = My.Resources.rpt_PagosFacturas

                Dim oMaestraDAO As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                oMaestraDAO.ConnectionString = Me.ConnectionString

                Dim headerTableName As String = oMaestraDAO.GetHeaderTableName(BookName2) 'eFact_Rec-pagosP09
                Dim bookname As String = oMaestraDAO.GetHeaderTableName(BookName3) 'eFact_Rec-pagosR09
                Dim FolioPoli As String = oMaestraDAO.GetHeaderTableName("efact_Folios")
                ' The branch table name comes from CLS_SucursalDAO's book and fills the
                ' SucursalName token.
                Dim sucursalName As String = oMaestraDAO.GetHeaderTableName(CLS_SucursalDAO.BookName)

                If Not VerifyIfStoredExist("SP_PagosFacturak") Then

                    strScript = strScript.Replace("PagosP", headerTableName)
                    strScript = strScript.Replace("PagosR", bookname)
                    strScript = strScript.Replace("ControlF", FolioPoli)
                    strScript = strScript.Replace("SucursalName", sucursalName)

                    SqlHelper.ExecuteNonQuery(strScript, Me.ConnectionString)

                Else
                    strScript = strScript.Replace("PagosP", headerTableName)
                    strScript = strScript.Replace("PagosR", bookname)
                    strScript = strScript.Replace("ControlF", FolioPoli)
                    strScript = strScript.Replace("SucursalName", sucursalName)
                    strScript = strScript.Replace("CREATE PROCEDURE", "ALTER PROCEDURE")

                    SqlHelper.ExecuteNonQuery(strScript, Me.ConnectionString)
                End If
            Catch ex As Exception
                Throw ex
            End Try

            Return retVal
        End Function

        ''' <summary>
        ''' Walks from a payment to the invoice behind its related documents in three queries. Each
        ''' stage overwrites the returned row only when it finds something, so the columns depend on
        ''' how far it got: fechapago if no active block matches, cve_bloq if the final join finds
        ''' nothing, otherwise NUM_DOC, BOOKID and FOLIOSERIES. Callers must check which columns are
        ''' present.
        ''' </summary>
        Public Function PagoActual(ID As Integer) As DataRow
            Dim datarow As DataRow = Nothing
            Dim result As DataTable = Nothing
            Dim resultF As DataTable = Nothing

            Try

                Dim oMaestraDAO As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                oMaestraDAO.ConnectionString = Me.ConnectionString

                Dim headerTableName As String = oMaestraDAO.GetHeaderTableName(m_BookName3)
                Dim headerTableName2 As String = oMaestraDAO.GetHeaderTableName(m_BookName2)

                If Not String.IsNullOrEmpty(headerTableName) And Not String.IsNullOrEmpty(headerTableName2) Then



                    Dim query = String.Format("SELECT fechapago FROM {0} WHERE NUM_DOC={1}", headerTableName2, ID)

                    result = Me.ExecuteDatatable(query, Nothing, Nothing)
                    If (Not result Is Nothing AndAlso result.Rows.Count > 0) Then
                        datarow = result.Rows(0)

                        ' The block description is 'eFact_Cfds' followed by the year and the
                        ' two-digit month of fechapago; Format with "0#" pads month 3 to "03" and
                        ' leaves 11 as "11". Only blocks with estatus 'A' qualify, and the first
                        ' match supplies cve_bloq.
                        Dim queryF = String.Format("select cve_bloq from dbconf_bloq where rtrim(des_bloq) = 'eFact_Cfds{0}{1}' and estatus = 'A'", Year(CDate(datarow("fechapago"))), Format(Month(CDate(datarow("fechapago"))), "0#"))
                        resultF = Me.ExecuteDatatable(queryF, Nothing, Nothing)
                        If (Not resultF Is Nothing AndAlso resultF.Rows.Count > 0) Then
                            datarow = resultF.Rows(0)

                            ' The invoice table is DBENC followed by cve_bloq. cve_bloq is also
                            ' returned as BOOKID, and related documents join to invoices through
                            ' IdDocumento = UUID. Because of the outer joins, C.NUM_DOC can be
                            ' null when no invoice matches, and with several related documents
                            ' only the first row is kept.
                            Dim query2 = String.Format("SELECT C.NUM_DOC,{0}  AS BOOKID,C.FOLIOSERIES FROM {1} PR LEFT OUTER JOIN {2} PP ON PR.OPERACIONID=PP.NUM_DOC LEFT OUTER JOIN DBENC{3} C ON PR.IdDocumento=C.UUID WHERE PP.NUM_DOC={4} ", datarow("cve_bloq"), headerTableName, headerTableName2, datarow("cve_bloq"), ID)

                            Dim resul2 As DataTable = Me.ExecuteDatatable(query2, Nothing, Nothing)
                            If (Not resul2 Is Nothing AndAlso resul2.Rows.Count > 0) Then
                                datarow = resul2.Rows(0)
                            End If


                        End If

                    End If

                End If

            Catch ex As Exception
                Throw ex
            End Try
            Return datarow
        End Function

        ''' <summary>
        ''' Returns the CuentaPago of the payment with this NUM_DOC. Any exception, including
        ''' Rows(0) on an empty result when the ID does not exist, leaves the result as an empty
        ''' string.
        ''' </summary>
        Public Function CuentaPago(ID As Integer) As String
            Dim ctaPago As String = ""

            Try
                '-- Obtiene el BookId del libro de cabecera de los pagos.
                '-- ------------------------------------------------------------------------------
                Dim oMaestraDAO As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                oMaestraDAO.ConnectionString = Me.ConnectionString

                Dim headerTableName As String = oMaestraDAO.GetHeaderTableName(m_BookName2)


                If Not String.IsNullOrEmpty(headerTableName) Then

                    Dim query As String = String.Format("Select CuentaPago from {0} where NUM_DOC = {1}", headerTableName, ID)
                    ctaPago = ExecuteDatatable(query, Nothing, Nothing).Rows(0)("CuentaPago")

                End If
            Catch ex As Exception

            End Try


            Return ctaPago
        End Function
        ''' <summary>
        ''' Marks a payment as removed by negating NUM_DOC on the payment, its related documents,
        ''' its invoice, the invoice's folio rows and the matching policy rows. Readers that filter
        ''' on num_doc &gt; 0 then no longer see them. It returns 1 once the batch has run, and 0
        ''' when the invoice block is not found or on any exception.
        ''' </summary>
        Public Function SuprimirPago(ID As Integer) As Integer
            Dim ret As Integer = 0

            Try
                '-- Obtiene el BookId del libro de cabecera de los pagos.
                '-- ------------------------------------------------------------------------------
                Dim oMaestraDAO As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                oMaestraDAO.ConnectionString = Me.ConnectionString

                Dim headerTableName As String = oMaestraDAO.GetHeaderTableName(BookName2)

                ' Takes the payment's ComprobanteBookId, reads that block's description and then
                ' resolves the description as a book name to find the invoice table. For an
                ' unknown ID the subquery yields NULL, nothing matches and the method returns 0.
                Dim ObtenerId As String = String.Format("SELECT DES_BLOQ FROM dbCONF_BLOQ WHERE CVE_BLOQ = (SELECT ComprobanteBookId FROM {0} WHERE NUM_DOC = {1})", headerTableName, ID)
                Dim dt As DataTable = ExecuteDatatable(ObtenerId, Nothing, Nothing)

                If (Not dt Is Nothing AndAlso dt.Rows.Count > 0) Then

                    Dim bloq As String = dt.Rows(0).Item("DES_BLOQ")
                    Dim headerTableName3 As String = oMaestraDAO.GetHeaderTableName(BookName3)
                    Dim HeaaderTabPoliza As String = oMaestraDAO.GetHeaderTableName("ePoliza")
                    Dim headerFolioPoliza As String = oMaestraDAO.GetHeaderTableName("eFact_SPAG09")
                    Dim tablename As String = oMaestraDAO.GetHeaderTableName(bloq)

                    Dim query As New StringBuilder

                    ' With XACT_ABORT ON, a runtime error rolls back the whole transaction, so all
                    ' five updates apply together or none do.
                    query.AppendLine("SET XACT_ABORT ON; BEGIN TRAN;")
                    ' ComprobanteId and FolioNumber are read before any update, because the
                    ' payment's NUM_DOC is negated next. For ID 57 the row becomes -57, and a
                    ' lookup by NUM_DOC = 57 afterwards would find nothing. The same sign flip
                    ' makes a second call with 57 return 0.
                    query.AppendLine(String.Format("DECLARE @ComprobanteId AS int = (SELECT ComprobanteId FROM {0} WHERE NUM_DOC = {1})", headerTableName, ID))
                    query.AppendLine(String.Format("DECLARE @FolioNumber AS int = (SELECT top 1 FolioNumber FROM {0} M INNER JOIN {1} PA ON M.NUM_DOC = PA.ComprobanteId WHERE M.NUM_DOC = @ComprobanteId)", tablename, headerTableName))
                    query.AppendLine(String.Format("UPDATE {0} SET NUM_DOC = (NUM_DOC * -1) WHERE NUM_DOC = {1}", headerTableName, ID))
                    ' Related documents are matched on OperacionID, which is left unchanged; only
                    ' their NUM_DOC sign flips.
                    query.AppendLine(String.Format("UPDATE {0} SET NUM_DOC = (NUM_DOC * -1) WHERE OperacionID = {1}", headerTableName3, ID))
                    query.AppendLine(String.Format("UPDATE M SET M.NUM_DOC = (M.NUM_DOC * -1) FROM {0} M INNER JOIN {1} PA ON M.NUM_DOC = PA.ComprobanteId WHERE M.NUM_DOC = @ComprobanteId", tablename, headerTableName))
                    ' Folio rows are found through FolioNumber and policy rows through
                    ' cxcFolioPoliza, so these joins still match after the earlier updates have
                    ' negated NUM_DOC on the invoice and folio rows.
                    query.AppendLine(String.Format("UPDATE PF SET PF.NUM_DOC = (PF.NUM_DOC * -1) FROM {0} PF INNER JOIN {1} M ON PF.FolioNumber = M.FolioNumber WHERE PF.FolioNumber = @FolioNumber", headerFolioPoliza, tablename))
                    query.AppendLine(String.Format("UPDATE EP SET EP.NUM_DOC = (EP.NUM_DOC * -1) FROM {0} EP INNER JOIN {1} PF ON EP.FolioPoliza = PF.cxcFolioPoliza WHERE PF.FolioNumber = @FolioNumber", HeaaderTabPoliza, headerFolioPoliza))
                    query.AppendLine("COMMIT TRAN;")

                    SqlHelper.ExecuteNonQuery(query.ToString, Me.ConnectionString)
                    ret = 1

                End If
            Catch ex As Exception

            End Try


            Return ret
        End Function

        ''' <summary>
        ''' Returns the invoice behind a payment with the client's email, looking the client up by
        ''' the invoice's ReceptorRFC. If the invoice query finds nothing, the row from the payment
        ''' table (ComprobanteBookId and ComprobanteId) is returned instead. If either table name is
        ''' unresolved or the payment is missing, the result is Nothing.
        ''' </summary>
        Public Function EmailPago(IdP As Integer) As DataRow
            Dim CFDPRelResult As DataTable = Nothing
            Dim CFDPRelRow As DataRow = Nothing

            Try

                Dim oMaestraDAO As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                oMaestraDAO.ConnectionString = Me.ConnectionString

                Dim headerTableName As String = oMaestraDAO.GetHeaderTableName(m_BookName3)
                Dim headerTablePago As String = oMaestraDAO.GetHeaderTableName(m_BookName2)
                Dim tableClient As String = oMaestraDAO.GetHeaderTableName("eclient")

                If Not String.IsNullOrEmpty(headerTableName) And Not String.IsNullOrEmpty(headerTablePago) Then

                    Dim query As String = String.Format("Select P.ComprobanteBookId,P.ComprobanteId from {0} P  where P.NUM_DOC = {1}", headerTablePago, IdP)

                    CFDPRelResult = ExecuteDatatable(query, Nothing, Nothing)

                    If (Not CFDPRelResult Is Nothing And CFDPRelResult.Rows.Count > 0) Then
                        CFDPRelRow = CFDPRelResult.Rows(0)

                        Dim ComprobanteBookId As String = CFDPRelRow.Item("ComprobanteBookId")
                        Dim comprobateId As String = CFDPRelRow.Item("ComprobanteId")

                        ' The invoice table is dbENC followed by ComprobanteBookId. Because of the
                        ' outer join, Email is null when no client row has that RFC, and when
                        ' several clients share the RFC only the first row is kept.
                        Dim query2 As String = String.Format("select C.NUM_DOC, Cli.Email,C.OperationType,C.FolioSeries,C.ReceptorRFC,{0} as ComprobanteBookID from dbENC{1} C left outer join {2} Cli on C.ReceptorRFC = Cli.RFC where C.NUM_DOC = {3}", ComprobanteBookId, ComprobanteBookId, tableClient, comprobateId)

                        Dim resultof As DataTable = ExecuteDatatable(query2, Nothing, Nothing)

                        If (Not resultof Is Nothing AndAlso resultof.Rows.Count > 0) Then

                            CFDPRelRow = resultof.Rows(0)
                        End If

                        Return CFDPRelRow

                    End If

                End If

                Return Nothing
            Catch ex As Exception
                Throw ex
            End Try

        End Function

        ''' <summary>
        ''' Has no declared return type, so it returns Object. It finds the payment's invoice table
        ''' through the tab_enc column of dbMaestra and then reads CFDXML by UUID there. It returns
        ''' the tab_enc row when the XML is not found or is null, and Nothing when the payment book
        ''' or the payment is missing.
        ''' </summary>
        Public Function GetCFDXMLFactByPago(Num_Doc As String, UUID As String)

            Dim result1 As DataTable = Nothing
            Dim result2 As DataTable = Nothing
            Dim FactRow As DataRow = Nothing

            Try
                '-- Obtiene el BookId del libro de cabecera de los pagos.
                '-- ------------------------------------------------------------------------------
                Dim oMaestraDAO As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                oMaestraDAO.ConnectionString = Me.ConnectionString

                Dim headerTableName As String = oMaestraDAO.GetHeaderTableName(m_BookName2)

                If Not String.IsNullOrEmpty(headerTableName) Then
                    ' Num_Doc is passed as a quoted literal with its quotes doubled, and SQL
                    ' Server converts it for the comparison with num_doc.
                    Dim query1 As String = String.Format("select tab_enc from dbMaestra where cve_bloq = (select ComprobanteBookId from {0} where num_doc = '{1}')", headerTableName, If(Num_Doc, "").Replace("'", "''"))

                    result1 = ExecuteDatatable(query1, Nothing, Nothing)

                    If ((Not result1 Is Nothing) AndAlso (result1.Rows.Count > 0)) AndAlso (Not IsDBNull(result1.Rows(0).Item("tab_enc"))) Then

                        FactRow = result1.Rows(0)


                        Dim ComprobanteBookId As String = IIf(Not String.IsNullOrEmpty(FactRow("tab_enc")), FactRow("tab_enc"), 0)

                        Dim query2 As String = String.Format("select CFDXML from {0} where UUID = '{1}'", ComprobanteBookId, If(UUID, "").Replace("'", "''"))

                        result2 = ExecuteDatatable(query2, Nothing, Nothing)

                        If ((Not result2 Is Nothing) AndAlso (result2.Rows.Count > 0)) AndAlso (Not IsDBNull(result2.Rows(0).Item("CFDXML"))) Then

                            FactRow = result2.Rows(0)

                        End If

                    End If

                End If


            Catch ex As Exception
                Throw ex
            End Try


            Return FactRow


        End Function

        ''' <summary>
        ''' Returns CFDXML and UUID of the invoice behind the payment whose related documents carry
        ''' this OperacionID. If the second query returns no rows, the first row, holding only
        ''' comprobantebookid, is returned instead.
        ''' </summary>
        Public Function GetXMLByOperationID(OpID As Integer)
            Dim result1 As DataTable = Nothing
            Dim DocRelRow As DataRow = Nothing

            Try

                Dim oMaestraDAO As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                oMaestraDAO.ConnectionString = Me.ConnectionString

                Dim headerTableName As String = oMaestraDAO.GetHeaderTableName(m_BookName3)
                Dim headerTableName2 As String = oMaestraDAO.GetHeaderTableName(m_BookName2)

                If Not String.IsNullOrEmpty(headerTableName) And Not String.IsNullOrEmpty(headerTableName2) Then

                    Dim query1 As String = String.Format("Select p.comprobantebookid from {0} PR left outer join {1} P on PR.operacionid = p.num_doc where(PR.operacionid = {2})", headerTableName, headerTableName2, OpID)

                    result1 = ExecuteDatatable(query1, Nothing, Nothing)

                    ' A null comprobantebookid stops the lookup and the method returns Nothing.
                    If ((Not result1 Is Nothing) AndAlso (result1.Rows.Count > 0)) AndAlso (Not IsDBNull(result1.Rows(0).Item("comprobantebookid"))) Then

                        DocRelRow = result1.Rows(0)

                        ' A book id that is not positive becomes 0, which makes the invoice table
                        ' name dbENC0.
                        Dim ComprobanteBookId As String = IIf(DocRelRow.Item("ComprobanteBookId") > 0, DocRelRow.Item("ComprobanteBookId"), 0)


                        Dim query2 As String = String.Format("Select CFDXML,UUID from {0} PR left outer join {1} P on PR.operacionid = p.num_doc left outer join dbENC{2} C on p.comprobanteid = c.num_doc where PR.operacionid = {3}", headerTableName, headerTableName2, ComprobanteBookId, OpID)

                        result1 = ExecuteDatatable(query2, Nothing, Nothing)

                        If ((Not result1 Is Nothing) AndAlso (result1.Rows.Count > 0)) Then

                            DocRelRow = result1.Rows(0)

                        End If

                    End If
                End If


            Catch ex As Exception
                Throw ex
            End Try


            Return DocRelRow

        End Function
        ''' <summary>
        ''' Returns ComprobanteBookId and ComprobanteId for an active payment only; a negated or
        ''' missing NUM_DOC gives Nothing. The return type is Object.
        ''' </summary>
        Public Function GetNum_DocBookIdByOperationID(OpID As Integer)
            Dim result1 As DataTable = Nothing
            Dim FacturaRow As DataRow = Nothing

            Try
                '-- Obtiene el BookId del libro de cabecera de los pagos.
                '-- ------------------------------------------------------------------------------
                Dim oMaestraDAO As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                oMaestraDAO.ConnectionString = Me.ConnectionString

                Dim headerTableName As String = oMaestraDAO.GetHeaderTableName(m_BookName2)

                If Not String.IsNullOrEmpty(headerTableName) Then
                    Dim query1 As String = String.Format("Select ComprobanteBookId,ComprobanteId from {0} where Num_Doc = {1} And Num_Doc > 0;", headerTableName, OpID)
                    result1 = ExecuteDatatable(query1, Nothing, Nothing)

                    If ((Not result1 Is Nothing) AndAlso (result1.Rows.Count > 0)) Then

                        FacturaRow = result1.Rows(0)

                    End If
                End If

            Catch ex As Exception
                Throw ex
            End Try


            Return FacturaRow
        End Function

        ''' <summary>
        ''' Maps every active payment for the RFC through GetEntityObject2. It returns an empty
        ''' list, not Nothing, when none match or the book is not configured.
        ''' </summary>
        Public Function GetComplementoByRFC(RFC As String, Generated As String) As List(Of CLS_Pago)
            Dim Complementos As New List(Of CLS_Pago)

            Try
                '-- Obtiene el BookId del libro de cabecera de los pagos.
                '-- ------------------------------------------------------------------------------
                Dim oMaestraDAO As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                oMaestraDAO.ConnectionString = Me.ConnectionString

                Dim headerTableName As String = oMaestraDAO.GetHeaderTableName(m_BookName2)

                If Not String.IsNullOrEmpty(headerTableName) Then
                    Dim query As String = String.Format("select * from {0} where num_doc > 0 and RFC='{1}'", headerTableName, If(RFC, "").Replace("'", "''"))

                    ' VB treats Nothing as equal to "", so a Nothing or empty Generated adds no
                    ' filter. Generated "1" appends " and IsGenerated = '1'".
                    If Generated <> "" Then
                        query += String.Format(" and IsGenerated = '{0}'", Generated.Replace("'", "''"))
                    End If


                    Dim dt As DataTable = ExecuteDatatable(query, Nothing, Nothing)

                    If (Not dt Is Nothing AndAlso dt.Rows.Count > 0) Then
                        For Each row As DataRow In dt.Rows

                            Complementos.Add(GetEntityObject2(row))

                        Next
                    End If
                End If
            Catch ex As Exception
                Throw ex
            End Try

            Return Complementos
        End Function

        ''' <summary>
        ''' Lists the active related documents that point to this invoice UUID, ordered by
        ''' numparcialidad so that installments come back in sequence, and maps them through
        ''' GetEntityObject3.
        ''' </summary>
        Public Function GetDocumentsByUUID(UUID As String) As List(Of CLS_DoctoRelacionado)

            Dim DocumentRel As New List(Of CLS_DoctoRelacionado)

            Try
                '-- Obtiene el BookId del libro de cabecera de los pagos.
                '-- ------------------------------------------------------------------------------
                Dim oMaestraDAO As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                oMaestraDAO.ConnectionString = Me.ConnectionString

                Dim headerTableName As String = oMaestraDAO.GetHeaderTableName(m_BookName3)

                If Not String.IsNullOrEmpty(headerTableName) Then
                    Dim query As String = String.Format("select * from {0} where (num_doc > 0) and (IdDocumento='{1}') order by numparcialidad asc;", headerTableName, If(UUID, "").Replace("'", "''"))
                    Dim dt As DataTable = ExecuteDatatable(query, Nothing, Nothing)

                    If (Not dt Is Nothing AndAlso dt.Rows.Count > 0) Then
                        For Each row As DataRow In dt.Rows
                            DocumentRel.Add(GetEntityObject3(row))
                        Next
                    End If
                End If
            Catch ex As Exception
                Throw ex
            End Try

            Return DocumentRel
        End Function

        ''' <summary>
        ''' Same query as GetDocumentsByUUID, but ordered by num_doc and mapped through
        ''' GetEntityObj3, so callers get the records in insertion-key order.
        ''' </summary>
        Public Function GetDocByUUID(UUID As String) As List(Of CLS_DoctoRelacionado)

            Dim DocumentRel As New List(Of CLS_DoctoRelacionado)

            Try
                '-- Obtiene el BookId del libro de cabecera de los pagos.
                '-- ------------------------------------------------------------------------------
                Dim oMaestraDAO As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                oMaestraDAO.ConnectionString = Me.ConnectionString

                Dim headerTableName As String = oMaestraDAO.GetHeaderTableName(m_BookName3)

                If Not String.IsNullOrEmpty(headerTableName) Then
                    Dim query As String = String.Format("select * from {0} where (num_doc > 0) and (IdDocumento='{1}') order by num_doc;", headerTableName, If(UUID, "").Replace("'", "''"))
                    Dim dt As DataTable = ExecuteDatatable(query, Nothing, Nothing)

                    If (Not dt Is Nothing AndAlso dt.Rows.Count > 0) Then
                        For Each row As DataRow In dt.Rows
                            DocumentRel.Add(GetEntityObj3(row))
                        Next
                    End If
                End If
            Catch ex As Exception
                Throw ex
            End Try

            Return DocumentRel
        End Function

        ''' <summary>
        ''' Looks for generated documents that name this UUID in UUIDCFDIRelacionado, across every
        ''' book listed in an active folio row with OperationType 2. It returns Nothing when no
        ''' folio row qualifies or on any exception.
        ''' </summary>
        Public Function GetNotasCreditoByUUUID(UUID As String) As DataTable

            Dim result2 As DataTable = Nothing

            Try
                Dim oMaestraDAO As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                oMaestraDAO.ConnectionString = Me.ConnectionString

                Dim headerTableName As String = oMaestraDAO.GetHeaderTableName(m_BookName7)
                Dim building As New StringBuilder

                building.AppendLine(String.Format("Select * from {0} where OperationType = 2 and num_doc > 0 ", headerTableName))

                Dim result As DataTable = ExecuteDatatable(building.ToString(), Nothing, Nothing)

                If (Not result Is Nothing AndAlso result.Rows.Count > 0) Then
                    For Each row As DataRow In result.Rows
                        Dim builder As New StringBuilder
                        Dim oBook As CoreFoundation.eBook.EntityObjects.CLS_BookInfo
                        ' Each folio row's BookId is turned into its physical header table through
                        ' CLS_Book, so every book may have its own table.
                        oBook = New CoreFoundation.eBOOK.BusinessLayer.CLS_Book With {.ConnectionString = MyBase.ConnectionString}.GetBook(Convert.ToInt32(row("BookId")))
                        builder.AppendLine(String.Format("select * from {0} where UUIDCFDIRelacionado = '{1}' and isGenerated = 1 ", oBook.HeaderTableName, If(UUID, "").Replace("'", "''")))
                        Dim bookResult As DataTable = ExecuteDatatable(builder.ToString(), Nothing, Nothing)
                        ' The first non-null result becomes the accumulator and later results are
                        ' merged into it. Merge adds any columns it lacks, and when the tables
                        ' have no primary key it appends rows, so books returning 2 and 3 rows
                        ' give 5.
                        If result2 Is Nothing Then
                            result2 = bookResult
                        ElseIf bookResult IsNot Nothing Then
                            result2.Merge(bookResult)
                        End If
                    Next
                End If
            Catch ex As Exception

            End Try

            Return result2

        End Function

#End Region

    End Class
End Namespace
