' Reads and writes payment records and their related documents, assembles T-SQL report batches,
' and installs report stored procedures. Each method first resolves physical table names from book
' names through a CLS_MAESTRA instance given this object's ConnectionString. Lookups and reports
' splice those names, and caller values, straight into SQL text, so callers supply
' already-formatted values. The installers load procedure scripts from project resources, swap
' placeholder words for the resolved tables, and run the script with CREATE or, when the procedure
' already exists, ALTER. Most report batches build temp tables, walk them with cursors and run
' dynamic SQL against per-book tables named DBENC followed by the book id.
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports System.Text
Imports LORVAVEX.PROCNASA.DataAccess

Namespace DataLayer.Complementos
    Partial Public Class CLS_RecepcionPagosDAO
        Inherits CLS_BaseDataObject

#Region "Constantes"

#End Region


        ''' <summary>
        ''' Writes the fields below into the m_BookName2 record whose id is Pago.Id and returns the
        ''' document number that Functions.UpdateinBook reports. Any non-positive result is folded
        ''' to 0, so -1 returns 0 and 57 returns 57. IIf gives back an Object that is converted to
        ''' Integer on return.
        ''' </summary>
        Public Function UpdatePagoGen(ByVal Pago As CLS_Pago, ByVal ComprobanteId As Integer, ByVal ComprobanteBookId As Integer, ByVal OperacionId As Integer) As Integer
            Try

                Dim Values As New List(Of CLS_FieldValues)


                ' OperacionId is tagged as a string field, while the two comprobante ids,
                ' IsGenerated and Monto are tagged as doubles, even though the ids are passed as
                ' strings.
                Values.Add(New CLS_FieldValues("OperacionId", CStr(OperacionId), ModEnums.FieldType.cFLDTYPE_STRING))
                Values.Add(New CLS_FieldValues("IsGenerated", Pago.IsGenerated, ModEnums.FieldType.cFLDTYPE_DOUBLE))
                Values.Add(New CLS_FieldValues("ComprobanteId", CStr(ComprobanteId), ModEnums.FieldType.cFLDTYPE_DOUBLE))
                Values.Add(New CLS_FieldValues("ComprobanteBookId", CStr(ComprobanteBookId), ModEnums.FieldType.cFLDTYPE_DOUBLE))
                Values.Add(New CLS_FieldValues("Monto", Pago.Monto, ModEnums.FieldType.cFLDTYPE_DOUBLE))

                Dim NumDoc As Integer = Functions.UpdateinBook(m_BookName2, Values, Nothing, Pago.Id, ConnectionString)

                Return IIf(NumDoc > 0, NumDoc, 0)

            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Returns True when no PagoEncabezado row with this NoDeControl is marked processed
        ''' without error, and False when at least one is. A Nothing table counts as no match and
        ''' gives True. NoDeControl is taken ByRef but never assigned.
        ''' </summary>
        Public Function VerificaPago(ByRef NoDeControl As String, Optional ConnString As String = "") As Boolean
            Try
                Dim Valido As Object = True
                Dim NombreTabla As String = "PagoEncabezado"
                ' Doubling each single quote keeps the value inside the literal, so O'Brien is
                ' sent as 'O''Brien'.
                Dim Qry As String = String.Format("Select * From {0} Where FacturakProcesado = 1 And FacturakError = 0 And NoDeControl = '{1}'", NombreTabla, Replace(NoDeControl, "'", "''"))
                ' Runs through SqlHelper with the ConnString argument rather than
                ' Me.ConnectionString.
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(Qry, ConnString)
                If (dt IsNot Nothing) AndAlso (dt.Rows.Count > 0) Then
                    Valido = False
                End If
                Return Valido
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Returns the CuentaContable stored for the given Clave in the table behind the
        ''' "RecepcionPagosCuenta" book. The result is "" when that table name does not resolve,
        ''' when nothing matches, or when the column is DBNull. Only the first returned row is read.
        ''' </summary>
        Public Function VerificaCtaContable(ByRef CuentaPagoDefault As String) As String
            VerificaCtaContable = ""
            Try
                Dim manager As CLS_MAESTRA
                manager = New CLS_MAESTRA
                manager.ConnectionString = Me.ConnectionString
                Dim bookName As String
                Dim TableName As String

                bookName = "RecepcionPagosCuenta"
                TableName = manager.GetHeaderTableName(bookName)

                If Not String.IsNullOrEmpty(TableName) Then
                    Dim Qry As String
                    Dim dt As DataTable
                    Qry = String.Format("Select CuentaContable From {0} Where Clave = '{1}'", TableName, Replace(CuentaPagoDefault, "'", "''"))
                    dt = ExecuteDatatable(Qry, Nothing, Nothing)
                    If (dt IsNot Nothing) Then
                        If (dt.Rows.Count > 0) Then
                            ' IIf yields an Object, which is converted to String when assigned to
                            ' the function's return value.
                            VerificaCtaContable = IIf(IsDBNull(dt.Rows(0)("CuentaContable")), "", dt.Rows(0)("CuentaContable"))
                        End If
                    End If
                End If
                Return VerificaCtaContable
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Runs usp_RPT_VALIDANET_PAGOSRECIBIDAS with UUIDs placed after exec as raw argument text.
        ''' The caller must therefore pass it already quoted for T-SQL, for example 'A,B' or N'...'.
        ''' </summary>
        Public Function GetComprobantesByUUIDs(ByVal UUIDs As String) As DataTable
            Try
                Dim manager As New CLS_MAESTRA
                manager.ConnectionString = Me.ConnectionString
                Dim Params As New Hashtable
                ' A bare empty literal ('') becomes six quotes, which T-SQL reads as a literal
                ' whose value is two quote characters. The procedure then receives '' instead of
                ' an empty string.
                If UUIDs = "''" Then
                    UUIDs = "''''''"
                End If
                Params.Add("@UUID", UUIDs)
                Dim Qry As String = String.Format("exec usp_RPT_VALIDANET_PAGOSRECIBIDAS {0}", UUIDs)
                Return ExecuteDatatable(Qry, Nothing, Nothing)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        Public Function QueryRepPagosRecibidos() As String
            Try
                Dim Qry As String = String.Empty
                Dim sQry As New StringBuilder
                Dim manager As New CLS_MAESTRA
                manager.ConnectionString = Me.ConnectionString
                Dim PagoTable As String = manager.GetHeaderTableName(m_BookName2)
                Dim DoctoRelTable As String = manager.GetHeaderTableName(m_BookName3)
                Dim PreRECPAGTable As String = manager.GetHeaderTableName("eFact_SRECPAG09")

                ' Working variables for the cursors below. @FECHAPAGO set to '' converts to SQL
                ' Server's base date rather than NULL.
                sQry.AppendLine("Declare @QUERY NVARCHAR(MAX)")
                sQry.AppendLine("Declare @IDDOCUMENTO NVARCHAR(50)")
                sQry.AppendLine("Declare @UUID_P NVARCHAR(50)")
                sQry.AppendLine("Declare @FECHAPAGO DATETIME")
                sQry.AppendLine("Declare @IMPPAGADO DECIMAL")
                sQry.AppendLine("Declare @FOLIOSERIES NVARCHAR(50)")
                sQry.AppendLine("Declare @FOLIONUMBER NVARCHAR(50)")
                sQry.AppendLine("Declare @ISCANCELLED BIT")
                sQry.AppendLine("Set @QUERY =''")
                sQry.AppendLine("Set @IDDOCUMENTO =''")
                sQry.AppendLine("Set @UUID_P =''")
                sQry.AppendLine("Set @FECHAPAGO =''")
                sQry.AppendLine("Set @IMPPAGADO =0")
                sQry.AppendLine("Set @FOLIOSERIES =''")
                sQry.AppendLine("Set @FOLIONUMBER =''")
                sQry.AppendLine("Set @ISCANCELLED =0")

                ' #DOCREL holds payment-to-document rows, #TEMP holds invoice header rows gathered
                ' per book, and #CONCENTRADO is the result set returned at the end.
                sQry.AppendLine("CREATE TABLE #TEMP (BOOKID INT, NUM_DOC INT, UUID NVARCHAR(50), INVOICEDATE DATETIME, FOLIOSERIES NVARCHAR(100), FOLIONUMBER NVARCHAR(100), ISCANCELLED BIT)")
                sQry.AppendLine("CREATE TABLE #CONCENTRADO (UUID NVARCHAR(50),PUUID NVARCHAR(50),PFECHA DATETIME, PIMPORTE Decimal,FOLIOSERIES NVARCHAR(50),FOLIONUMBER NVARCHAR(50),ISCANCELLED BIT,PBOOKID INT,PID INT)")
                sQry.AppendLine("CREATE TABLE  #DOCREL (IdDocumento NVARCHAR(100),FHA_ALTA DATETIME, ComprobanteId INT, ComprobanteBookId INT,ImpPagado FLOAT,FechaPago  DATETIME)")
                ' @UUID is concatenated inside IN (...), so it must be a comma-separated list of
                ' quoted literals such as 'X','Y'. Because the WHERE filters on B, payments with
                ' no related document row are dropped despite the LEFT JOIN, and only payments
                ' with NUM_DOC > 0 are kept.
                sQry.AppendLine("Set @QUERY='INSERT INTO #DOCREL SELECT B.IDDOCUMENTO,A.FHA_ALTA, ISNULL(A.COMPROBANTEID, 0) AS COMPROBANTEID, ")
                sQry.AppendLine("ISNULL(A.COMPROBANTEBOOKID, 0) AS COMPROBANTEBOOKID, CAST(B.IMPPAGADO AS FLOAT) AS IMPPAGADO,A.FECHAPAGO ")
                sQry.AppendLine(String.Format("FROM {0} A LEFT JOIN {1} B On A.NUM_DOC = B.OPERACIONID WHERE B.IDDOCUMENTO In ('+@UUID+') AND A.NUM_DOC > 0'", PagoTable, DoctoRelTable))
                sQry.AppendLine("EXECUTE SP_EXECUTESQL @QUERY")
                ' When no related documents were found, both cursors are skipped and the final
                ' SELECT returns an empty #CONCENTRADO with its column layout.
                sQry.AppendLine("IF ((SELECT COUNT(*) FROM #DOCREL)>0) BEGIN ")
                sQry.AppendLine("Declare @COMPROBANTEBOOKID INT")
                sQry.AppendLine("Declare @COMPROBANTEID INT")
                sQry.AppendLine("set @COMPROBANTEBOOKID=0")
                sQry.AppendLine("Set @COMPROBANTEID =0")

                sQry.AppendLine("/*CURSOR PARA OBTENER PAGOS*/")
                ' For each distinct book id in #DOCREL, builds the header table name from it (book
                ' 12 reads DBENC12). It copies that book's headers whose NUM_DOC is one of the
                ' ComprobanteId values recorded for the book.
                sQry.AppendLine("Declare #COMP_BOOKID CURSOR LOCAL")
                sQry.AppendLine(vbTab & "For SELECT DISTINCT COMPROBANTEBOOKID FROM #DOCREL")
                sQry.AppendLine(vbTab & "OPEN #COMP_BOOKID")
                sQry.AppendLine(vbTab & "FETCH #COMP_BOOKID INTO @COMPROBANTEBOOKID")
                sQry.AppendLine(vbTab & "While @@FETCH_STATUS=0")
                sQry.AppendLine(vbTab & "BEGIN")
                sQry.AppendLine(vbTab & vbTab & "IF ((SELECT COUNT(*) FROM #DOCREL WHERE COMPROBANTEBOOKID=@COMPROBANTEBOOKID)>0) BEGIN ")
                sQry.AppendLine(vbTab & vbTab & vbTab & "SET @QUERY='INSERT INTO #TEMP SELECT '+ CAST(@COMPROBANTEBOOKID AS NVARCHAR(50))+' AS BOOKID, C.NUM_DOC, C.UUID, C.INVOICEDATE, C.FOLIOSERIES, C.FOLIONUMBER, C.ISCANCELLED ")
                ' The join to the eFact_SRECPAG09 table adds no columns to #TEMP; the copied
                ' values come only from alias C.
                sQry.AppendLine(String.Format(vbTab & vbTab & "FROM DBENC'+CAST(@COMPROBANTEBOOKID AS NVARCHAR(50))+' C LEFT OUTER JOIN {0} OP ON C.FOLIONUMBER = OP.FOLIONUMBER AND C.FOLIOSERIES= OP.FOLIOSERIE WHERE C.NUM_DOC IN (SELECT COMPROBANTEID FROM #DOCREL WHERE COMPROBANTEBOOKID='+CAST(@COMPROBANTEBOOKID AS NVARCHAR(50))+')'", PreRECPAGTable))
                sQry.AppendLine(vbTab & vbTab & "    EXECUTE SP_EXECUTESQL @QUERY")
                sQry.AppendLine(vbTab & vbTab & "END")
                sQry.AppendLine(vbTab & "FETCH #COMP_BOOKID INTO @COMPROBANTEBOOKID")
                sQry.AppendLine(vbTab & "END")
                sQry.AppendLine(vbTab & "CLOSE #COMP_BOOKID")
                sQry.AppendLine(vbTab & "DEALLOCATE #COMP_BOOKID")

                sQry.AppendLine(vbTab & "/*CURSOR PARA  RELACIONAR PAGOS CON FACTURAS*/")
                ' Walks every #DOCREL row and, when #TEMP has a header for the same book and
                ' document, writes one #CONCENTRADO row. That row pairs the related document id
                ' (UUID) with the header's UUID (PUUID), folio, cancel flag, payment date and
                ' amount.
                sQry.AppendLine("DECLARE #COMP_REL CURSOR LOCAL")
                sQry.AppendLine(vbTab & vbTab & "FOR SELECT COMPROBANTEBOOKID,COMPROBANTEID,IDDOCUMENTO,ISNULL(IMPPAGADO,0),FECHAPAGO FROM #DOCREL")
                sQry.AppendLine("OPEN #COMP_REL")
                sQry.AppendLine("FETCH #COMP_REL INTO @COMPROBANTEBOOKID,@COMPROBANTEID,@IDDOCUMENTO,@IMPPAGADO,@FECHAPAGO")
                sQry.AppendLine("WHILE @@FETCH_STATUS=0")
                sQry.AppendLine("BEGIN")
                sQry.AppendLine(vbTab & "IF ((SELECT COUNT(*) FROM #TEMP WHERE BOOKID=@COMPROBANTEBOOKID And NUM_DOC=@COMPROBANTEID)>0) BEGIN ")
                ' If several #TEMP rows match, the variable assignment keeps values from one of
                ' them. Rows with no match never reach this point, so stale variable values are
                ' not inserted.
                sQry.AppendLine(vbTab & vbTab & "SELECT @UUID_P=ISNULL(UUID,''),@FOLIOSERIES=ISNULL(FOLIOSERIES,''),@FOLIONUMBER=ISNULL(FOLIONUMBER,''),@ISCANCELLED=ISNULL(ISCANCELLED,0) FROM #TEMP WHERE BOOKID=@COMPROBANTEBOOKID AND NUM_DOC=@COMPROBANTEID" & vbTab)
                sQry.AppendLine(vbTab & vbTab & "INSERT INTO #CONCENTRADO (UUID,PUUID ,PFECHA, PIMPORTE ,FOLIOSERIES ,FOLIONUMBER,ISCANCELLED ,PBOOKID ,PID )")
                sQry.AppendLine(vbTab & vbTab & "VALUES (@IDDOCUMENTO,@UUID_P,@FECHAPAGO,@IMPPAGADO,@FOLIOSERIES,@FOLIONUMBER,@ISCANCELLED,@COMPROBANTEBOOKID,@COMPROBANTEID)")
                sQry.AppendLine(" END")
                sQry.AppendLine(" FETCH #COMP_REL INTO @COMPROBANTEBOOKID,@COMPROBANTEID,@IDDOCUMENTO,@IMPPAGADO,@FECHAPAGO")
                sQry.AppendLine("END")
                sQry.AppendLine("CLOSE #COMP_REL")
                sQry.AppendLine("DEALLOCATE #COMP_REL")
                sQry.AppendLine("END")

                ' The result is selected before the temp tables are dropped, so the caller
                ' receives #CONCENTRADO even though the tables are gone afterwards.
                sQry.AppendLine("SELECT * FROM  #CONCENTRADO")
                sQry.AppendLine("DROP TABLE #DOCREL")
                sQry.AppendLine("DROP TABLE #TEMP")
                sQry.AppendLine("DROP TABLE #CONCENTRADO")

                Return sQry.ToString

            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Installs the procedure text held in resource SP_RPT_PAGOS_SUB2 after replacing its
        ''' placeholder words with the resolved table names. Both ConFac and GralConfig map to the
        ''' same eFact_GralConfig table. String.Replace is ordinal and case-sensitive and rewrites
        ''' every occurrence, including placeholder text inside longer words. No Try block is used,
        ''' so any failure propagates to the caller.
        ''' </summary>
        Public Sub GetStoredProcedureSubAlmacenDrogas()
            Dim Qry As String = My.Resources.SP_RPT_PAGOS_SUB2

            Dim manager As New CLS_MAESTRA
            manager.ConnectionString = Me.ConnectionString

            Dim PagoTable As String = manager.GetHeaderTableName(BookName2)
            Dim DoctoRelTable As String = manager.GetHeaderTableName(BookName3)
            Dim ConfiTable As String = manager.GetHeaderTableName("eFact_GralConfig")
            Dim ControlFTable As String = manager.GetHeaderTableName("efact_Folios")

            ' The existence check uses the name SP_RPT_PAGOS_SUB2, so that must be the procedure
            ' the resource creates for the ALTER branch to apply.
            If Not VerifyIfStoredExist("SP_RPT_PAGOS_SUB2") Then

                Qry = Qry.Replace("PagosP", PagoTable)
                Qry = Qry.Replace("PagosR", DoctoRelTable)
                Qry = Qry.Replace("ConFac", ConfiTable)
                Qry = Qry.Replace("ControlF", ControlFTable)
                Qry = Qry.Replace("GralConfig", ConfiTable)

                SqlHelper.ExecuteNonQuery(Qry, Me.ConnectionString)
            Else

                Qry = Qry.Replace("PagosP", PagoTable)
                Qry = Qry.Replace("PagosR", DoctoRelTable)
                Qry = Qry.Replace("ConFac", ConfiTable)
                Qry = Qry.Replace("ControlF", ControlFTable)
                Qry = Qry.Replace("GralConfig", ConfiTable)
                ' Switching to ALTER lets the script run again on a database where the procedure
                ' already exists. The match is case-sensitive, so the resource must spell it
                ' exactly as CREATE PROCEDURE.
                Qry = Qry.Replace("CREATE PROCEDURE", "ALTER PROCEDURE")

                SqlHelper.ExecuteNonQuery(Qry, Me.ConnectionString)
            End If
        End Sub

        ''' <summary>
        ''' Returns the issued payment receipts whose payments fall in a date range. Block ids for
        ''' eFact_OperType and eFact_ReceivedCFD are looked up in DBCONF_BLOQ, and the operation
        ''' type whose description is PAGOS is found. Each header book referenced by matching
        ''' payments is then scanned for uncancelled, stamped receipts of that type.
        ''' </summary>
        Public Function GetComprobantesPagoByFechas(ByVal FHAINI As Date, ByVal FHAFIN As Date) As DataTable
            Try
                Dim manager As New CLS_MAESTRA
                manager.ConnectionString = Me.ConnectionString
                Dim PagoTable As String = manager.GetHeaderTableName(BookName2)
                Dim FoliosTable As String = manager.GetHeaderTableName("efact_Folios")

                Dim sQry As New StringBuilder

                sQry.AppendLine("DECLARE @OPERTYPE NVARCHAR(50)")
                sQry.AppendLine("DECLARE @BOOKOPERTYPE NVARCHAR(50)")
                sQry.AppendLine("DECLARE @queryOT NVARCHAR(1000)")
                sQry.AppendLine("DECLARE @BookIdPago INT")
                sQry.AppendLine("DECLARE @QUERY NVARCHAR(MAX)")
                sQry.AppendLine("DECLARE @BookIdRec int")
                sQry.AppendLine("CREATE TABLE #PAGO (NUM_DOC INT,FolioSeries NVARCHAR(50),FolioNumber NVARCHAR(50),CertificateSerialNumber NVARCHAR(200),InvoiceDate DATETIME,FechaTimbrado DATETIME ,OperationBookId INT,OperationId INT ,ReceptorRFC NVARCHAR(50),ReceptorName NVARCHAR(4000),UUID NVARCHAR(100), Valido BIT,BookId int)")
                sQry.AppendLine("SELECT @BOOKOPERTYPE = CVE_BLOQ FROM DBCONF_BLOQ WHERE DES_BLOQ = 'eFact_OperType'")
                sQry.AppendLine("SELECT @BookIdRec = CVE_BLOQ FROM DBCONF_BLOQ WHERE DES_BLOQ = 'eFact_ReceivedCFD'")
                ' The operation type comes back through an output parameter of sp_executesql. If
                ' no PAGOS type exists, @OPERTYPE stays NULL, the per-book query below
                ' concatenates to NULL under default settings, and #PAGO stays empty.
                sQry.AppendLine(String.Format("SET @queryOT = 'SELECT @OPERTYPEOUT = operationType FROM {0} where operationType = (Select NUM_DOC from dbENC' + @BOOKOPERTYPE + ' WHERE TypeDescription = ''PAGOS'')' ", FoliosTable))
                sQry.AppendLine("EXECUTE SP_EXECUTESQL @queryOT,N'@OPERTYPEOUT nvarchar(50) output',@OPERTYPEOUT = @OPERTYPE output")
                sQry.AppendLine("SET @BookIdPago=0")
                sQry.AppendLine("DECLARE #SeriesPagos CURSOR LOCAL  ")
                ' The dateadd/datediff pair strips the time part, so both ends count as whole
                ' days: a payment late on the end day is included. Payments in the received-CFD
                ' book and rows missing comprobante ids are excluded. If @BookIdRec is NULL, the
                ' <> test excludes every row.
                sQry.AppendLine(String.Format("FOR SELECT distinct COMPROBANTEBOOKID FROM {0} WHERE ComprobanteBookId <> @BookIdRec and dateadd(dd, datediff(dd, 0, FechaPago), 0) BETWEEN dateadd(dd, datediff(dd, 0,'{1}'), 0) and dateadd(dd, datediff(dd, 0, '{2}'), 0) AND COMPROBANTEID IS NOT NULL AND COMPROBANTEBOOKID IS NOT NULL", PagoTable, FHAINI.ToString("yyyy-MM-dd"), FHAFIN.ToString("yyyy-MM-dd")))
                sQry.AppendLine("OPEN #SeriesPagos ")
                sQry.AppendLine("FETCH #SeriesPagos INTO @BookIdPago")
                sQry.AppendLine("WHILE @@FETCH_STATUS=0  ")
                sQry.AppendLine("BEGIN")
                ' FHA_ALTA lands in the InvoiceDate column, and every row gets Valido = 1 plus the
                ' book id it came from. The quadrupled quotes become '' inside the dynamic SQL, so
                ' rows with an empty or NULL UUID are skipped.
                sQry.AppendLine("     SET @QUERY=N'INSERT INTO #PAGO SELECT NUM_DOC,FolioSeries,FolioNumber,CertificateSerialNumber,FHA_ALTA,FechaTimbrado,OperationBookId,OperationId,ReceptorRFC, ReceptorName,UUID,cast((1)as bit) as Valido, '+ CAST(@BookIdPago AS NVARCHAR(10)) +'  FROM DBENC'+ CAST(@BookIdPago AS NVARCHAR(10)) + ' WHERE  OperationType='+ @OPERTYPE + ' and num_doc>0 and IsCancelled =0 and isnull(UUID,'''')<>''''' ")
                sQry.AppendLine("     EXECUTE SP_EXECUTESQL @QUERY")
                sQry.AppendLine("     FETCH #SeriesPagos INTO @BookIdPago")
                sQry.AppendLine("END")
                sQry.AppendLine("CLOSE #SeriesPagos")
                sQry.AppendLine("DEALLOCATE #SeriesPagos  ")
                sQry.AppendLine("SELECT * from #PAGO")
                sQry.AppendLine("DROP TABLE #PAGO")

                ' Runs the batch through the base class's ExecuteDatatable and returns the rows of
                ' #PAGO.
                Return ExecuteDatatable(sQry.ToString, Nothing, Nothing)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Returns the NUM_DOC of a payment record in m_BookName2 that points to the given document
        ''' and book, or 0 when none exists or the table name does not resolve. TOP 1 has no ORDER
        ''' BY, so when several match, which one is returned is not fixed.
        ''' </summary>
        Public Function GetComplementoByNumDocP(ByVal NumDoc As Integer, ByVal BookId As Integer) As Integer
            Try
                Dim NumDocAux As Integer = 0
                Dim manager As New CLS_MAESTRA
                manager.ConnectionString = Me.ConnectionString
                Dim TableName As String
                TableName = manager.GetHeaderTableName(m_BookName2)

                If Not String.IsNullOrEmpty(TableName) Then
                    Dim Qry As String
                    Dim dt As DataTable
                    Qry = String.Format("select top 1 * from {0} where ComprobanteId= {1} and ComprobanteBookId={2} and (NUM_DOC>0);", TableName, NumDoc, BookId)
                    dt = ExecuteDatatable(Qry, Nothing, Nothing)
                    If (dt IsNot Nothing) Then
                        If (dt.Rows.Count > 0) Then
                            NumDocAux = dt.Rows(0)("Num_doc")
                        End If
                    End If
                End If
                Return NumDocAux
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Returns every payment record in m_BookName2 linked to the given document and book, each
        ''' mapped through GetEntityObject2. Unlike GetComplementoByNumDocP there is no NUM_DOC &gt;
        ''' 0 filter. The list is empty when nothing matches.
        ''' </summary>
        Public Function GetComplementoByNumDocmMulti(ByVal NumDoc As Integer, ByVal BookId As Integer) As List(Of CLS_Pago)
            Dim ComplementoTraslado As New List(Of CLS_Pago)
            Try
                Dim manager As New CLS_MAESTRA
                manager.ConnectionString = Me.ConnectionString

                Dim TableName As String
                TableName = manager.GetHeaderTableName(m_BookName2)

                If Not String.IsNullOrEmpty(TableName) Then
                    Dim Qry As String
                    Dim dt As DataTable
                    ' The format arguments go in BookId, NumDoc order to match ComprobanteBookId
                    ' and ComprobanteId.
                    Qry = String.Format("select * from {0} where ComprobanteBookId={1} and ComprobanteId = {2};", TableName, BookId, NumDoc)
                    dt = ExecuteDatatable(Qry, Nothing, Nothing)
                    If (dt IsNot Nothing) Then
                        If (dt.Rows.Count > 0) Then
                            For Each dr As DataRow In dt.Rows
                                ComplementoTraslado.Add(GetEntityObject2(dr))
                            Next
                        End If
                    End If
                End If
                Return ComplementoTraslado
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Installs the resource script SP_RPT_Fact_Pagos after replacing PagosP, PagosR and
        ''' ControlF with the resolved table names. The existence check looks for
        ''' SP_RPT_FACTURAS_PAGO, so the ALTER branch applies only when a procedure of that name is
        ''' present.
        ''' </summary>
        Public Sub GetStoredProcedureFactPAG()
            Dim Qry As String = My.Resources.SP_RPT_Fact_Pagos

            Dim manager As New CLS_MAESTRA
            manager.ConnectionString = Me.ConnectionString

            Dim PagoTable As String = manager.GetHeaderTableName(BookName2)
            Dim DoctoRelTable As String = manager.GetHeaderTableName(BookName3)
            Dim ControlFTable As String = manager.GetHeaderTableName("efact_Folios")

            If Not VerifyIfStoredExist("SP_RPT_FACTURAS_PAGO") Then

                Qry = Qry.Replace("PagosP", PagoTable)
                Qry = Qry.Replace("PagosR", DoctoRelTable)
                Qry = Qry.Replace("ControlF", ControlFTable)

                SqlHelper.ExecuteNonQuery(Qry, Me.ConnectionString)
            Else

                Qry = Qry.Replace("PagosP", PagoTable)
                Qry = Qry.Replace("PagosR", DoctoRelTable)
                Qry = Qry.Replace("ControlF", ControlFTable)
                Qry = Qry.Replace("CREATE PROCEDURE", "ALTER PROCEDURE")

                SqlHelper.ExecuteNonQuery(Qry, Me.ConnectionString)
            End If
        End Sub

        Public Function GetStoredProcedurePagAnt(ByVal Anio As String, ByVal Mes As String) As DataTable
            Try
                Dim Qry As String = My.Resources.SP_RPT_PAGOSEMITIDOSEXCEL.ToString()

                Dim manager As New CLS_MAESTRA
                manager.ConnectionString = Me.ConnectionString

                Dim PagoTable As String = manager.GetHeaderTableName(BookName2)
                Dim DoctoRelTable As String = manager.GetHeaderTableName(BookName3)
                Dim ControlFTable As String = manager.GetHeaderTableName("efact_Folios")
                Dim ConfFactTable As String = manager.GetHeaderTableName("eFact_GralConfig")

                Qry = Qry.Replace("PAGOSPAGO", PagoTable)
                Qry = Qry.Replace("DOCTOREL", DoctoRelTable)
                Qry = Qry.Replace("EFACT_FOLIOS", ControlFTable)
                Qry = Qry.Replace("CONF_FACTURAK", ConfFactTable)
                ' @AN_ACT and @MES are replaced in the text rather than bound as parameters, so
                ' the values must already be valid SQL where the script uses them.
                Qry = Qry.Replace("@AN_ACT", Anio)
                Qry = Qry.Replace("@MES", Mes)

                Return SqlHelper.ExecuteDatatable(Qry, Me.ConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Same pattern as GetStoredProcedurePagAnt for the received-payments script, with five
        ''' table placeholders. Replacements run in the order shown, and each rewrites every
        ''' occurrence in the text produced by the step before.
        ''' </summary>
        Public Function GetStoredProcedurePagAntRECPAG(ByVal Anio As String, ByVal Mes As String) As DataTable
            Try
                Dim Qry As String = My.Resources.SP_RPT_PAGOSRECIBIDOSEXCEL.ToString()

                Dim manager As New CLS_MAESTRA
                manager.ConnectionString = Me.ConnectionString

                Dim PagoTable As String = manager.GetHeaderTableName(BookName2)
                Dim DoctoRelTable As String = manager.GetHeaderTableName(BookName3)
                Dim SubRECPAG09Table As String = manager.GetHeaderTableName("eFact_SRECPAG09")
                Dim RECFACTTable As String = manager.GetHeaderTableName("eFact_ReceivedCFD")
                Dim SubRECFAC09Table As String = manager.GetHeaderTableName("eFact_SRecibidas09")

                Qry = Qry.Replace("PAGOSPAGO", PagoTable)
                Qry = Qry.Replace("DOCTOREL", DoctoRelTable)
                Qry = Qry.Replace("SRECPAG09", SubRECPAG09Table)
                Qry = Qry.Replace("RECEIVEDCFD", RECFACTTable)
                Qry = Qry.Replace("SRECIBIDAS09", SubRECFAC09Table)
                Qry = Qry.Replace("@AN_ACT", Anio)
                Qry = Qry.Replace("@MES", Mes)

                Return SqlHelper.ExecuteDatatable(Qry, Me.ConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Installs the resource script SP_VALIDANET_FACTURASXPAGOS_RECIBIDOS with four table
        ''' placeholders replaced. The existence check uses the name
        ''' SP_VALIDANET_FACTURAS_PAGOS_RECIBIDOS to choose CREATE or ALTER.
        ''' </summary>
        Public Sub GetStoredProcedureFactRECPAG()
            Dim Qry As String = My.Resources.SP_VALIDANET_FACTURASXPAGOS_RECIBIDOS

            Dim manager As New CLS_MAESTRA
            manager.ConnectionString = Me.ConnectionString

            Dim PagoTable As String = manager.GetHeaderTableName(BookName2)
            Dim DoctoRelTable As String = manager.GetHeaderTableName(BookName3)
            Dim PreRECPAGTable As String = manager.GetHeaderTableName("eFact_SRECPAG09")
            Dim PreRECFACTTable As String = manager.GetHeaderTableName("eFact_ReceivedCFD")

            If Not VerifyIfStoredExist("SP_VALIDANET_FACTURAS_PAGOS_RECIBIDOS") Then

                Qry = Qry.Replace("PagosP", PagoTable)
                Qry = Qry.Replace("PagosR", DoctoRelTable)
                Qry = Qry.Replace("PreRECPAG", PreRECPAGTable)
                Qry = Qry.Replace("PreRECFACT", PreRECFACTTable)

                SqlHelper.ExecuteNonQuery(Qry, Me.ConnectionString)
            Else

                Qry = Qry.Replace("PagosP", PagoTable)
                Qry = Qry.Replace("PagosR", DoctoRelTable)
                Qry = Qry.Replace("PreRECPAG", PreRECPAGTable)
                Qry = Qry.Replace("PreRECFACT", PreRECFACTTable)
                Qry = Qry.Replace("CREATE PROCEDURE", "ALTER PROCEDURE")

                SqlHelper.ExecuteNonQuery(Qry, Me.ConnectionString)
            End If
        End Sub

        ''' <summary>
        ''' Installs the resource script SP_RPT_FACTURAS_PAGO_ALM_DROGAS, replacing PagosP, PagosR,
        ''' ControlF and GralConfig. The ALTER branch is chosen when a procedure with that same name
        ''' already exists.
        ''' </summary>
        Public Sub GetStoredProcedureFACxPAGSubAlmacenDrogas()
            Dim Qry As String = My.Resources.SP_RPT_FACTURAS_PAGO_ALM_DROGAS

            Dim manager As New CLS_MAESTRA
            manager.ConnectionString = Me.ConnectionString

            Dim PagoTable As String = manager.GetHeaderTableName(BookName2)
            Dim DoctoRelTable As String = manager.GetHeaderTableName(BookName3)
            Dim ConfiTable As String = manager.GetHeaderTableName("eFact_GralConfig")
            Dim ControlFTable As String = manager.GetHeaderTableName("efact_Folios")

            If Not VerifyIfStoredExist("SP_RPT_FACTURAS_PAGO_ALM_DROGAS") Then

                Qry = Qry.Replace("PagosP", PagoTable)
                Qry = Qry.Replace("PagosR", DoctoRelTable)
                Qry = Qry.Replace("ControlF", ControlFTable)
                Qry = Qry.Replace("GralConfig", ConfiTable)

                SqlHelper.ExecuteNonQuery(Qry, Me.ConnectionString)
            Else

                Qry = Qry.Replace("PagosP", PagoTable)
                Qry = Qry.Replace("PagosR", DoctoRelTable)
                Qry = Qry.Replace("ControlF", ControlFTable)
                Qry = Qry.Replace("GralConfig", ConfiTable)
                Qry = Qry.Replace("CREATE PROCEDURE", "ALTER PROCEDURE")

                SqlHelper.ExecuteNonQuery(Qry, Me.ConnectionString)
            End If
        End Sub
    End Class
End Namespace
