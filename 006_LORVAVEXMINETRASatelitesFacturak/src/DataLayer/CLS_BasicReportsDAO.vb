' Holds the T-SQL text for the invoice reports and installs stored procedures from embedded
' resources. The report methods only build and return script text. The caller must run that text
' with the parameters it uses but never declares (@PINITIALDATE, @PFINALDATE, @PRFCCLIENTE,
' @FECHA_I, @FECHA_F, @RFC, @FECHAINICIAL, @FECHAFINAL), or the batch fails to compile. Most
' scripts resolve physical table names at run time through DBMAESTRA joined to DBCONF_BLOQ by
' block description, splice them into dynamic SQL, collect rows in temp tables and drop those
' tables at the end. The Verify methods each check whether a procedure exists, rewrite the
' resource script to CREATE or ALTER, and run it on the system connection.
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL
Imports System.Text
Namespace DataLayer
''' <summary>
''' Every report method is Shared and only returns a string. The two Verify…GetCFDI methods are
''' instance methods, so they need an object even though they keep no state.
''' </summary>
Public Class CLS_BasicReportsDAO

    Public Shared Function GetReportRetencionScript() As String


        Return ""
    End Function
    Public Shared Function GetBasicReportScript() As String
        Dim STR_SQL As New StringBuilder


        STR_SQL.AppendLine("       		-- DECLARACION DE VARIABLES")
        STR_SQL.AppendLine("DECLARE @YEAR VARCHAR(4)	")
        STR_SQL.AppendLine("DECLARE @MONTH VARCHAR(2)")

        STR_SQL.AppendLine("DECLARE @MONTHDIFF INT				-- MONTH DIFFERENCE BETWEEN @PINITIALDATE AND @PFINALDATE")
        STR_SQL.AppendLine("DECLARE @ICOUNT INT					-- ITERATION COUNTER.")
        STR_SQL.AppendLine("DECLARE @IDATE DATETIME				-- ITERATION DATE")
        STR_SQL.AppendLine("DECLARE @OPERATIONTYPETABLENAME NVARCHAR(50);	")
        STR_SQL.AppendLine("DECLARE @SQL NVARCHAR(4000)			-- SQL QUERY BUILDER")
        STR_SQL.AppendLine("DECLARE @INVOICETABLENAME NVARCHAR(50)")
        STR_SQL.AppendLine("-- ASIGNAR A LAS VARIABLES...")
        STR_SQL.AppendLine("SET @SQL = ''")
        ' Counts month boundaries, not elapsed time. A range from November to February of the next
        ' year gives 3, and the loop below then runs four times, once for each of November,
        ' December, January and February.
        STR_SQL.AppendLine("SET @MONTHDIFF = DATEDIFF(MONTH, @PINITIALDATE, @PFINALDATE)")
        STR_SQL.AppendLine("SET @ICOUNT = 0")
        STR_SQL.AppendLine("")
        STR_SQL.AppendLine("-- GET OPERATION TYPE HEADER TABLE NAME...")
        STR_SQL.AppendLine("DECLARE @BOOKNAMEOPERTYPE NVARCHAR(50)")
        STR_SQL.AppendLine("SET @BOOKNAMEOPERTYPE = 'EFACT_OperType'")
        ' Resolves the physical operation-type table once, before the loop, because every month's
        ' query joins the same table. If several rows match, the variable keeps one of their
        ' values. If none match, it stays NULL.
        STR_SQL.AppendLine("SELECT @OPERATIONTYPETABLENAME = M.TAB_ENC ")
        STR_SQL.AppendLine("FROM DBMAESTRA M")
        STR_SQL.AppendLine("LEFT OUTER JOIN DBCONF_BLOQ B ON (M.CVE_BLOQ = B.CVE_BLOQ)")
        STR_SQL.AppendLine("WHERE RTRIM(B.DES_BLOQ) = RTRIM(@BOOKNAMEOPERTYPE)")
        STR_SQL.AppendLine("")
        ' Only the year and month of @IDATE are read inside the loop, so its day and time do not
        ' matter.
        STR_SQL.AppendLine("SET @IDATE = @PINITIALDATE")
        STR_SQL.AppendLine("-- Se crea tabla temporal con el resultado de las consultas a las tablas mensuales")
        ' INSERT … EXECUTE fills this table by position, so the column order here must match the
        ' column order of the dynamic SELECT below, whatever the names.
        STR_SQL.AppendLine("CREATE TABLE #REPORT(FECHA DATETIME, RFC_CLIENTE NVARCHAR(20), NOMBRECOMERCIAL NVARCHAR(100), TIPO_OPERACION NVARCHAR(50), SERIE NVARCHAR(10), FOLIO INT, SUBTOTAL FLOAT, IVA FLOAT, TOTAL FLOAT, STATUS NVARCHAR(50), MES INT, ANIO INT, NOMBREMES NVARCHAR(30));")
        STR_SQL.AppendLine("")
        ' A temp table created by the outer batch is visible inside the sp_executesql call, which
        ' is how the dynamic query can join it for Spanish month names.
        STR_SQL.AppendLine("			CREATE TABLE #NOMBREMESES (NUMEROMES INT, NOMBREMES NVARCHAR(50))")
        STR_SQL.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (1,'ENERO')")
        STR_SQL.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (2,'FEBRERO')")
        STR_SQL.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (3,'MARZO')")
        STR_SQL.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (4,'ABRIL')")
        STR_SQL.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (5,'MAYO')")
        STR_SQL.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (6,'JUNIO')")
        STR_SQL.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (7,'JULIO')")
        STR_SQL.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (8,'AGOSTO')")
        STR_SQL.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (9,'SEPTIEMBRE')")
        STR_SQL.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (10,'OCTUBRE')")
        STR_SQL.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (11,'NOVIEMBRE')")
        STR_SQL.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (12,'DICIEMBRE')")
        STR_SQL.AppendLine("")
        STR_SQL.AppendLine("--======================= CICLO===================================")
        ' Inclusive bound: @ICOUNT runs from 0 to @MONTHDIFF, so a range inside a single month
        ' still runs once, with @MONTHDIFF = 0.
        STR_SQL.AppendLine("WHILE(@ICOUNT <= @MONTHDIFF)")
        STR_SQL.AppendLine("BEGIN")
        ' In T-SQL a DECLARE is scoped to the whole batch, so placing it inside the loop does not
        ' reset @BOOKNAME on each pass. It is reassigned below anyway.
        STR_SQL.AppendLine("DECLARE @BOOKNAME NVARCHAR(50)")
        STR_SQL.AppendLine("SET @YEAR = CONVERT(VARCHAR, YEAR(@IDATE))")
        STR_SQL.AppendLine("SET @MONTH = CONVERT(VARCHAR, MONTH(@IDATE))")
        STR_SQL.AppendLine("")
        STR_SQL.AppendLine("-- SI EL MES SOLO TIENE UN DIGITO ANTEPONGO UN 0.")
        ' Pads the month to two digits so the block name has a fixed width. Month 7 becomes '07',
        ' while month 11 stays '11'.
        STR_SQL.AppendLine("IF(LEN(@MONTH) = 1)")
        STR_SQL.AppendLine("SET @MONTH = '0' + @MONTH")
        STR_SQL.AppendLine("")
        STR_SQL.AppendLine("-- GET CFD HEADER TABLE NAME...")
        ' The block description is 'EFACT_CFDS' followed by the four-digit year and the two-digit
        ' month, so July looks up the description ending in '07'.
        STR_SQL.AppendLine("SET @BOOKNAME = 'EFACT_CFDS' + @YEAR + @MONTH")
        ' A SELECT assignment that finds no row leaves the variable unchanged, so it is set to NULL
        ' first: a month with no registered table leaves it NULL, as on the first month.
        STR_SQL.AppendLine("SET @INVOICETABLENAME = NULL")
        STR_SQL.AppendLine("SELECT @INVOICETABLENAME = M.TAB_ENC ")
        STR_SQL.AppendLine("FROM DBMAESTRA M")
        STR_SQL.AppendLine("LEFT OUTER JOIN DBCONF_BLOQ B ON (M.CVE_BLOQ = B.CVE_BLOQ)")
        STR_SQL.AppendLine("WHERE RTRIM(B.DES_BLOQ) = RTRIM(@BOOKNAME)")
        STR_SQL.AppendLine("--===========================LLENAMOS TABLA 1===================")

        STR_SQL.AppendLine("IF LEN(RTRIM(@SQL)) > 0")
        STR_SQL.AppendLine("SET @SQL = @SQL + ' UNION '")
        ' Inside this N'…' literal each doubled quote ('') becomes one quote in the generated
        ' query, so ''ACTIVO'' becomes the string 'ACTIVO'. The CASE turns ISCANCELLED = 0 into
        ' ACTIVO and any other value into CANCELADA.
        STR_SQL.AppendLine("SET @SQL = N'SELECT F.INVOICEDATE AS FECHA, F.RECEPTORRFC AS RFC_CLIENTE, F.RECEPTORNAME AS NOMBRECOMECIAL, T.TYPEDESCRIPTION AS TIPO_OPERACION,")
        STR_SQL.AppendLine("F.FOLIOSERIES AS SERIE, F.FOLIONUMBER AS FOLIO,[SUBTOTAL],")
        STR_SQL.AppendLine("[IVA],[TOTAL], CASE WHEN F.ISCANCELLED = 0 THEN ''ACTIVO'' ELSE ''CANCELADA'' END AS STATUS,")
        STR_SQL.AppendLine("MONTH(F.INVOICEDATE) AS MES, YEAR(F.INVOICEDATE) AS ANIO, ")
        ' STR returns a right-aligned, space-padded string, so LTRIM is needed before checking the
        ' length. For month 7 this yields '7', then '07', and with the joined name the result is
        ' '07 - JULIO'.
        STR_SQL.AppendLine("CASE WHEN LEN(LTRIM(STR(MONTH(F.INVOICEDATE)))) = 1 THEN ''0'' + LTRIM(STR(MONTH(F.INVOICEDATE)))ELSE   LTRIM(STR(MONTH(F.INVOICEDATE))) END	+'' - '' + M.NOMBREMES AS NOMBREMES")
        ' The month's table name and the operation-type table name are concatenated into the text.
        ' Only operation types with NUM_DOC > 0 can match the join.
        STR_SQL.AppendLine("FROM ' + @INVOICETABLENAME + ' F LEFT OUTER JOIN ' + @OPERATIONTYPETABLENAME + ' T ON (F.OPERATIONTYPE = T.NUM_DOC AND T.NUM_DOC > 0) ")
        STR_SQL.AppendLine("LEFT OUTER JOIN #NOMBREMESES M ON (MONTH(F.INVOICEDATE) = M.NUMEROMES)")
        ' DATEADD(DD, DATEDIFF(DD, 0, x), 0) drops the time of day, so BETWEEN includes every
        ' invoice on the final day. Style 101 renders the bounds as mm/dd/yyyy. Because T is
        ' left-joined, an invoice with no matching operation type has a NULL TypeDescription,
        ' fails the <> test and is left out.
        STR_SQL.AppendLine("WHERE DATEADD(DD, DATEDIFF(DD, 0, F.INVOICEDATE), 0) BETWEEN ''' + CONVERT(VARCHAR, @PINITIALDATE, 101) + ''' AND ''' + CONVERT(VARCHAR, @PFINALDATE, 101) + ''' AND F.NUM_DOC > 0 AND T.TypeDescription <> ''RECIBOS DE NOMINA'' ' ")


        ' Each pass appends only rows from the current month's table, and the date filter also
        ' applies the overall range inside that table.
        STR_SQL.AppendLine("INSERT INTO #REPORT")
        STR_SQL.AppendLine("EXECUTE SP_EXECUTESQL @SQL")
        ' Adding a month can clamp the day, for example from the 31st to the 30th. This does no
        ' harm because only YEAR and MONTH of @IDATE are used.
        STR_SQL.AppendLine("SET @IDATE = DATEADD(MONTH, 1, @IDATE)")
        STR_SQL.AppendLine("SET @ICOUNT = @ICOUNT + 1")
        STR_SQL.AppendLine("End")
        STR_SQL.AppendLine("")
        STR_SQL.AppendLine("")


        ' The headers are display captions, so a consumer reading the result by column name must
        ' use these bracketed names.
        STR_SQL.AppendLine("SELECT Fecha, RFC_CLIENTE AS [RFC CLIENTE], NOMBRECOMERCIAL AS [NOMBRE COMERCIAL], TIPO_OPERACION AS [TIPO DE OPERACION],")
        STR_SQL.AppendLine("SERIE, FOLIO, SUBTOTAL, IVA AS [IVA CALCULADO], TOTAL,STATUS AS [ESTADO], MES AS [NUMERO MES], ANIO AS [AÑO], NOMBREMES AS [MES],STATUS FROM #REPORT")
        ' The temp tables are dropped explicitly so the script can run again on the same
        ' connection without CREATE TABLE failing.
        STR_SQL.AppendLine("DROP TABLE #REPORT")
        STR_SQL.AppendLine("DROP TABLE #NOMBREMESES")

        Return STR_SQL.ToString
    End Function


    Public Shared Function GetBasicReportByClientScript() As String
        Dim STR_SQL As New StringBuilder


        STR_SQL.AppendLine("       		-- DECLARACION DE VARIABLES")
        STR_SQL.AppendLine("DECLARE @YEAR VARCHAR(4)	")
        STR_SQL.AppendLine("DECLARE @MONTH VARCHAR(2)")

        STR_SQL.AppendLine("DECLARE @MONTHDIFF INT				-- MONTH DIFFERENCE BETWEEN @PINITIALDATE AND @PFINALDATE")
        STR_SQL.AppendLine("DECLARE @ICOUNT INT					-- ITERATION COUNTER.")
        STR_SQL.AppendLine("DECLARE @IDATE DATETIME				-- ITERATION DATE")
        STR_SQL.AppendLine("DECLARE @OPERATIONTYPETABLENAME NVARCHAR(50);	")
        STR_SQL.AppendLine("DECLARE @SQL NVARCHAR(4000)			-- SQL QUERY BUILDER")
        STR_SQL.AppendLine("DECLARE @INVOICETABLENAME NVARCHAR(50)")
        STR_SQL.AppendLine("-- ASIGNAR A LAS VARIABLES...")
        STR_SQL.AppendLine("SET @SQL = ''")
        STR_SQL.AppendLine("SET @MONTHDIFF = DATEDIFF(MONTH, @PINITIALDATE, @PFINALDATE)")
        STR_SQL.AppendLine("SET @ICOUNT = 0")
        STR_SQL.AppendLine("")
        STR_SQL.AppendLine("-- GET OPERATION TYPE HEADER TABLE NAME...")
        STR_SQL.AppendLine("DECLARE @BOOKNAMEOPERTYPE NVARCHAR(50)")
        STR_SQL.AppendLine("SET @BOOKNAMEOPERTYPE = 'EFACT_OperType'")
        STR_SQL.AppendLine("SELECT @OPERATIONTYPETABLENAME = M.TAB_ENC ")
        STR_SQL.AppendLine("FROM DBMAESTRA M")
        STR_SQL.AppendLine("LEFT OUTER JOIN DBCONF_BLOQ B ON (M.CVE_BLOQ = B.CVE_BLOQ)")
        STR_SQL.AppendLine("WHERE RTRIM(B.DES_BLOQ) = RTRIM(@BOOKNAMEOPERTYPE)")
        STR_SQL.AppendLine("")
        STR_SQL.AppendLine("SET @IDATE = @PINITIALDATE")
        STR_SQL.AppendLine("-- Se crea tabla temporal con el resultado de las consultas a las tablas mensuales")
        ' The columns are named after the invoice fields, but the insert is still positional.
        ' ISCANCELLED holds the text ACTIVO or CANCELADA produced by the CASE, not a bit, which is
        ' why it is NVARCHAR.
        STR_SQL.AppendLine("CREATE TABLE #REPORT(INVOICEDATE DATETIME, RECEPTORRFC NVARCHAR(20), RECEPTORNAME NVARCHAR(100), TYPEDESCRIPTION NVARCHAR(50), FOLIOSERIES NVARCHAR(10), FOLIONUMBER INT, SUBTOTAL FLOAT, IVA FLOAT, TOTAL FLOAT, ISCANCELLED NVARCHAR(50), NUMEROMES INT, ANIO INT, NOMBREMES NVARCHAR(30));")
        STR_SQL.AppendLine("")
        STR_SQL.AppendLine("			CREATE TABLE #NOMBREMESES (NUMEROMES INT, NOMBREMES NVARCHAR(50))")
        STR_SQL.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (1,'ENERO')")
        STR_SQL.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (2,'FEBRERO')")
        STR_SQL.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (3,'MARZO')")
        STR_SQL.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (4,'ABRIL')")
        STR_SQL.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (5,'MAYO')")
        STR_SQL.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (6,'JUNIO')")
        STR_SQL.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (7,'JULIO')")
        STR_SQL.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (8,'AGOSTO')")
        STR_SQL.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (9,'SEPTIEMBRE')")
        STR_SQL.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (10,'OCTUBRE')")
        STR_SQL.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (11,'NOVIEMBRE')")
        STR_SQL.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (12,'DICIEMBRE')")
        STR_SQL.AppendLine("")
        STR_SQL.AppendLine("--======================= CICLO===================================")
        STR_SQL.AppendLine("WHILE(@ICOUNT <= @MONTHDIFF)")
        STR_SQL.AppendLine("BEGIN")
        STR_SQL.AppendLine("DECLARE @BOOKNAME NVARCHAR(50)")
        STR_SQL.AppendLine("SET @YEAR = CONVERT(VARCHAR, YEAR(@IDATE))")
        STR_SQL.AppendLine("SET @MONTH = CONVERT(VARCHAR, MONTH(@IDATE))")
        STR_SQL.AppendLine("")
        STR_SQL.AppendLine("-- SI EL MES SOLO TIENE UN DIGITO ANTEPONGO UN 0.")
        STR_SQL.AppendLine("IF(LEN(@MONTH) = 1)")
        STR_SQL.AppendLine("SET @MONTH = '0' + @MONTH")
        STR_SQL.AppendLine("")
        STR_SQL.AppendLine("-- GET CFD HEADER TABLE NAME...")
        STR_SQL.AppendLine("SET @BOOKNAME = 'EFACT_CFDS' + @YEAR + @MONTH")
        STR_SQL.AppendLine("SET @INVOICETABLENAME = NULL")
        STR_SQL.AppendLine("SELECT @INVOICETABLENAME = M.TAB_ENC ")
        STR_SQL.AppendLine("FROM DBMAESTRA M")
        STR_SQL.AppendLine("LEFT OUTER JOIN DBCONF_BLOQ B ON (M.CVE_BLOQ = B.CVE_BLOQ)")
        STR_SQL.AppendLine("WHERE RTRIM(B.DES_BLOQ) = RTRIM(@BOOKNAME)")
        STR_SQL.AppendLine("--===========================LLENAMOS TABLA 1===================")
        STR_SQL.AppendLine("IF LEN(RTRIM(@SQL)) > 0")
        STR_SQL.AppendLine("SET @SQL = @SQL + ' UNION '")
        STR_SQL.AppendLine("SET @SQL = N'SELECT F.INVOICEDATE AS FECHA, F.RECEPTORRFC AS RFC_CLIENTE, F.RECEPTORNAME AS NOMBRECOMECIAL, T.TYPEDESCRIPTION AS TIPO_OPERACION,")
        STR_SQL.AppendLine("F.FOLIOSERIES AS SERIE, F.FOLIONUMBER AS FOLIO,[SUBTOTAL],")
        STR_SQL.AppendLine("[IVA],[TOTAL], CASE WHEN F.ISCANCELLED = 0 THEN ''ACTIVO'' ELSE ''CANCELADA'' END AS STATUS,")
        STR_SQL.AppendLine("MONTH(F.INVOICEDATE) AS MES, YEAR(F.INVOICEDATE) AS ANIO, ")
        STR_SQL.AppendLine("CASE WHEN LEN(LTRIM(STR(MONTH(F.INVOICEDATE)))) = 1 THEN ''0'' + LTRIM(STR(MONTH(F.INVOICEDATE)))ELSE   LTRIM(STR(MONTH(F.INVOICEDATE))) END	+'' - '' + M.NOMBREMES AS NOMBREMES")
        STR_SQL.AppendLine("FROM ' + @INVOICETABLENAME + ' F LEFT OUTER JOIN ' + @OPERATIONTYPETABLENAME + ' T ON (F.OPERATIONTYPE = T.NUM_DOC AND T.NUM_DOC > 0) ")
        STR_SQL.AppendLine("LEFT OUTER JOIN #NOMBREMESES M ON (MONTH(F.INVOICEDATE) = M.NUMEROMES)")
        ' This WHERE differs from GetBasicReportScript only in having no TypeDescription
        ' condition, so every operation type is kept.
        STR_SQL.AppendLine("WHERE DATEADD(DD, DATEDIFF(DD, 0, F.INVOICEDATE), 0) BETWEEN ''' + CONVERT(VARCHAR, @PINITIALDATE, 101) + ''' AND ''' + CONVERT(VARCHAR, @PFINALDATE, 101) + ''' AND F.NUM_DOC > 0 ' ")

        STR_SQL.AppendLine("INSERT INTO #REPORT")
        STR_SQL.AppendLine("EXECUTE SP_EXECUTESQL @SQL")
        STR_SQL.AppendLine("SET @IDATE = DATEADD(MONTH, 1, @IDATE)")
        STR_SQL.AppendLine("SET @ICOUNT = @ICOUNT + 1")
        STR_SQL.AppendLine("End")
        STR_SQL.AppendLine("")
        STR_SQL.AppendLine("")
        STR_SQL.AppendLine("--FILTRO FINAL")
        ' An empty or all-blank @PRFCCLIENTE returns every row. A NULL @PRFCCLIENTE makes the test
        ' unknown, takes the ELSE branch and matches no rows there.
        STR_SQL.AppendLine("IF RTRIM(@PRFCCLIENTE) = ''")
        STR_SQL.AppendLine("SELECT INVOICEDATE AS FECHA, RECEPTORRFC AS  [RFC DEL RECEPTOR] , RECEPTORNAME AS [NOMBRE COMERCIAL], TYPEDESCRIPTION AS [TIPO DE DOCUMENTO],")
        STR_SQL.AppendLine("FOLIOSERIES AS SERIE, FOLIONUMBER AS FOLIO, SUBTOTAL, IVA AS [IVA CALCULADO], TOTAL, ISCANCELLED AS ESTADO, NUMEROMES AS [NUMERO MES],")
        STR_SQL.AppendLine("ANIO AS AÑO, NOMBREMES AS [MES] FROM #REPORT")
        STR_SQL.AppendLine("ELSE")
        ' The match is an exact equality on the stored RFC, with no trimming or pattern matching.
        STR_SQL.AppendLine("SELECT INVOICEDATE AS FECHA, RECEPTORRFC AS  [RFC DEL RECEPTOR] , RECEPTORNAME AS [NOMBRE COMERCIAL], TYPEDESCRIPTION AS [TIPO DE DOCUMENTO],")
        STR_SQL.AppendLine("FOLIOSERIES AS SERIE, FOLIONUMBER AS FOLIO, SUBTOTAL, IVA AS [IVA CALCULADO], TOTAL, ISCANCELLED AS ESTADO, NUMEROMES AS [NUMERO MES],")
        STR_SQL.AppendLine("ANIO AS AÑO, NOMBREMES AS [MES] FROM #REPORT WHERE RECEPTORRFC = @PRFCCLIENTE")
        STR_SQL.AppendLine("")
        STR_SQL.AppendLine("DROP TABLE #REPORT")
        STR_SQL.AppendLine("DROP TABLE #NOMBREMESES")

        Return STR_SQL.ToString
    End Function
    Public Shared Function GetBasicReportProdByClientScript() As String
        Dim STR_SQL As New StringBuilder
        STR_SQL.AppendLine("-- DECLARACION DE VARIABLES")
        STR_SQL.AppendLine("DECLARE @QUERY NVARCHAR(4000),")
        ' Every series adds one SELECT block, so the text has no fixed bound.
        STR_SQL.AppendLine("@QUERYCONSULTA NVARCHAR(MAX),")
        STR_SQL.AppendLine("@PRODENC NVARCHAR(20),")
        STR_SQL.AppendLine("@PREFENC NVARCHAR(20),")
        STR_SQL.AppendLine("@PREFDET NVARCHAR(20),")
        STR_SQL.AppendLine("@SERIE AS NVARCHAR(20),")
        STR_SQL.AppendLine("@IDATE AS NVARCHAR(25),")
        STR_SQL.AppendLine("@FDATE AS NVARCHAR(25),")
        STR_SQL.AppendLine("@CONT AS INTEGER")
        STR_SQL.AppendLine("DECLARE @TableClient nvarchar(40)")
        ' Finds the product table through the active 'EPRODUCT' block. TOP 1 keeps the subquery to
        ' a single CVE_BLOQ even if several blocks share the description.
        STR_SQL.AppendLine("SELECT @PRODENC = TAB_ENC FROM DBMAESTRA WHERE CVE_BLOQ = (SELECT top 1 CVE_BLOQ FROM DBCONF_BLOQ WHERE DES_BLOQ = 'EPRODUCT' AND ESTATUS ='A')")
        ' Holds the list of series the cursor below walks through.
        STR_SQL.AppendLine("CREATE TABLE #TEMP (SERIE NVARCHAR(50))")
        ' The folios table name is itself looked up, so the series list needs a dynamic query.
        ' Only series whose OperationType is 1 are collected.
        STR_SQL.AppendLine("SET @QUERY = N'SELECT SERIES FROM '+(SELECT TAB_ENC FROM DBMAESTRA WHERE CVE_BLOQ = (SELECT CVE_BLOQ FROM DBCONF_BLOQ WHERE DES_BLOQ = 'eFact_Folios')) + ' WHERE OperationType = 1;'")
        STR_SQL.AppendLine("INSERT INTO #TEMP  EXEC(@QUERY);")
        ' Style 103 parses the incoming text as dd/mm/yyyy. The value is then cast back to
        ' NVARCHAR so it can be spliced into the dynamic query as a quoted literal.
        STR_SQL.AppendLine("SET @IDATE = CAST((SELECT CONVERT (datetime, @FECHA_I,103)) AS NVARCHAR)")
        STR_SQL.AppendLine("SET @FDATE = CAST((SELECT CONVERT (datetime, @FECHA_F,103)) AS NVARCHAR)")
        STR_SQL.AppendLine("SET @CONT = 0")
        STR_SQL.AppendLine("SET @QUERYCONSULTA = ''")
        ' A GLOBAL cursor lives for the whole connection until it is deallocated, so CLOSE and
        ' DEALLOCATE at the end are needed before the script can run again on the same connection.
        STR_SQL.AppendLine("DECLARE #CURSORSERIES CURSOR GLOBAL")
        STR_SQL.AppendLine("FOR SELECT SERIE FROM #TEMP")
        STR_SQL.AppendLine("OPEN #CURSORSERIES")
        STR_SQL.AppendLine("FETCH #CURSORSERIES into @SERIE")
        STR_SQL.AppendLine("WHILE(@@fetch_status=0)")
        STR_SQL.AppendLine("BEGIN")
        STR_SQL.AppendLine("SET @TableClient = (select top 1 TAB_ENC FROM dbMAESTRA where CVE_BLOQ=(select top 1 CVE_BLOQ from dbconf_bloq where des_bloq='eClient'))")
        ' For each series, finds the header table (TAB_ENC) and detail table (TAB_DET) whose block
        ' description contains 'eFact_S', the series and '09'. Both variables feed the FROM clause
        ' of that series' SELECT block.
        STR_SQL.AppendLine("SELECT @PREFENC = TAB_ENC,@PREFDET = TAB_DET FROM DBMAESTRA WHERE CVE_BLOQ = (SELECT CVE_BLOQ FROM DBCONF_BLOQ WHERE DES_BLOQ LIKE '%eFact_S'+@SERIE+'09%')")
        ' @CONT counts the blocks already appended, so UNION goes only between blocks and never
        ' before the first one.
        STR_SQL.AppendLine("IF @CONT>0 BEGIN")
        STR_SQL.AppendLine("SET @QUERYCONSULTA = @QUERYCONSULTA + ' UNION '")
        STR_SQL.AppendLine("End")
        STR_SQL.AppendLine("SET @QUERYCONSULTA = @QUERYCONSULTA +  N'")
        ' Each block totals quantity, amount and detail IVA. UNION also removes rows that come out
        ' identical across series.
        STR_SQL.AppendLine("SELECT client.nombrecomercial AS [CLIENTE],producto.clave AS [No IDENTIFICACION],preD.medida as [UNIDAD],preD.valorunitario AS [VALOR UNITARIO],preD.descripcion AS [DESCRIPCION],sum(preD.cantidad) AS [CANTIDAD],sum(preD.importe) AS [IMPORTE],sum(preD.IvaImporteDET) as [IVA]")
        STR_SQL.AppendLine("FROM '+ @PREFENC +' preE left outer join '+ @PREFDET +' preD ")
        STR_SQL.AppendLine("ON preE.num_doc = preD.num_doc left outer join '+@PRODENC+' producto ")
        STR_SQL.AppendLine("ON preD.descripcion = producto.descripcion left outer join '+@TableClient+' client ")
        STR_SQL.AppendLine("ON preE.RFC = client.RFC ")
        ' Doubling every single quote in @RFC keeps it inside the quoted literal of the generated
        ' query. For example, an RFC containing O'X is written as 'O''X'.
        STR_SQL.AppendLine("WHERE client.RFC = '''+REPLACE(@RFC,'''','''''')+'''")
        STR_SQL.AppendLine("AND")
        ' Both sides are cut to midnight, so the comparison is by whole days and both ends are
        ' inclusive.
        STR_SQL.AppendLine("DATEADD(DD, DATEDIFF(DD, 0, preE.fechatimbrado), 0) >= DATEADD(DD, DATEDIFF(DD, 0, ''' + @IDATE + '''), 0)")
        STR_SQL.AppendLine("AND")
        STR_SQL.AppendLine("DATEADD(DD, DATEDIFF(DD, 0, preE.fechatimbrado), 0) <= DATEADD(DD, DATEDIFF(DD, 0, ''' + @FDATE + '''), 0)")
        ' The grouping key has to list every non-aggregated column in the SELECT. Adding a column
        ' to the SELECT means adding it here too.
        STR_SQL.AppendLine("GROUP BY client.nombrecomercial, producto.clave,preD.valorunitario,preD.descripcion,preD.medida'")
        STR_SQL.AppendLine("SET @CONT=@CONT+1")
        STR_SQL.AppendLine("FETCH #CURSORSERIES INTO @SERIE")
        STR_SQL.AppendLine("End")
        STR_SQL.AppendLine("CLOSE #CURSORSERIES")
        STR_SQL.AppendLine("DEALLOCATE #CURSORSERIES")
        STR_SQL.AppendLine("DROP TABLE #TEMP")
        STR_SQL.AppendLine("--PRINT @QUERYCONSULTA")
        ' The whole UNION runs as one statement and produces one result set. If there are no
        ' series, the text is empty and nothing is returned.
        STR_SQL.AppendLine("EXEC(@QUERYCONSULTA);")

        Return STR_SQL.ToString()
    End Function
    ''' <summary>
    ''' Passes the date range straight to the stored procedure usp_RPT_GENERATABLAFACTURA. The
    ''' result sets are whatever that procedure returns.
    ''' </summary>
    Public Shared Function GetBasicReportByClienteMayorScript() As String
        Dim STR_SQL As New StringBuilder

        STR_SQL.AppendLine("       		-- MANDA LLAMAR AL STORE MAESTRO")
        STR_SQL.AppendLine("execute usp_RPT_GENERATABLAFACTURA  @PINITIALDATE, @PFINALDATE")

        Return STR_SQL.ToString
    End Function

    ''' <summary>
    ''' Same monthly loop as GetBasicReportByClientScript, but it returns only invoices that are not
    ''' cancelled and omits the invoice date from the output.
    ''' </summary>
    Public Shared Function GetBasicReportCFDsActvs() As String
        Dim STR_SQL As New StringBuilder


        STR_SQL.AppendLine("       		-- DECLARACION DE VARIABLES")
        STR_SQL.AppendLine("DECLARE @YEAR VARCHAR(4)	")
        STR_SQL.AppendLine("DECLARE @MONTH VARCHAR(2)")

        STR_SQL.AppendLine("DECLARE @MONTHDIFF INT				-- MONTH DIFFERENCE BETWEEN @PINITIALDATE AND @PFINALDATE")
        STR_SQL.AppendLine("DECLARE @ICOUNT INT					-- ITERATION COUNTER.")
        STR_SQL.AppendLine("DECLARE @IDATE DATETIME				-- ITERATION DATE")
        STR_SQL.AppendLine("DECLARE @OPERATIONTYPETABLENAME NVARCHAR(50);	")
        STR_SQL.AppendLine("DECLARE @SQL NVARCHAR(4000)			-- SQL QUERY BUILDER")
        STR_SQL.AppendLine("DECLARE @INVOICETABLENAME NVARCHAR(50)")
        STR_SQL.AppendLine("-- ASIGNAR A LAS VARIABLES...")
        STR_SQL.AppendLine("SET @SQL = ''")
        STR_SQL.AppendLine("SET @MONTHDIFF = DATEDIFF(MONTH, @PINITIALDATE, @PFINALDATE)")
        STR_SQL.AppendLine("SET @ICOUNT = 0")
        STR_SQL.AppendLine("")
        STR_SQL.AppendLine("-- GET OPERATION TYPE HEADER TABLE NAME...")
        STR_SQL.AppendLine("DECLARE @BOOKNAMEOPERTYPE NVARCHAR(50)")
        STR_SQL.AppendLine("SET @BOOKNAMEOPERTYPE = 'EFACT_OperType'")
        STR_SQL.AppendLine("SELECT @OPERATIONTYPETABLENAME = M.TAB_ENC ")
        STR_SQL.AppendLine("FROM DBMAESTRA M")
        STR_SQL.AppendLine("LEFT OUTER JOIN DBCONF_BLOQ B ON (M.CVE_BLOQ = B.CVE_BLOQ)")
        STR_SQL.AppendLine("WHERE RTRIM(B.DES_BLOQ) = RTRIM(@BOOKNAMEOPERTYPE)")
        STR_SQL.AppendLine("")
        STR_SQL.AppendLine("SET @IDATE = @PINITIALDATE")
        STR_SQL.AppendLine("-- Se crea tabla temporal con el resultado de las consultas a las tablas mensuales")
        ' RECEPTORNAME is wider here (500) than in the other reports (100), so longer receiver
        ' names fit without overflowing the insert.
        STR_SQL.AppendLine("CREATE TABLE #REPORT(INVOICEDATE DATETIME, RECEPTORRFC NVARCHAR(20), RECEPTORNAME NVARCHAR(500), TYPEDESCRIPTION NVARCHAR(50), FOLIOSERIES NVARCHAR(10), FOLIONUMBER INT, SUBTOTAL FLOAT, IVA FLOAT, TOTAL FLOAT, ISCANCELLED NVARCHAR(50), NUMEROMES INT, ANIO INT, NOMBREMES NVARCHAR(30));")
        STR_SQL.AppendLine("")
        STR_SQL.AppendLine("			CREATE TABLE #NOMBREMESES (NUMEROMES INT, NOMBREMES NVARCHAR(50))")
        STR_SQL.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (1,'ENERO')")
        STR_SQL.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (2,'FEBRERO')")
        STR_SQL.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (3,'MARZO')")
        STR_SQL.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (4,'ABRIL')")
        STR_SQL.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (5,'MAYO')")
        STR_SQL.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (6,'JUNIO')")
        STR_SQL.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (7,'JULIO')")
        STR_SQL.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (8,'AGOSTO')")
        STR_SQL.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (9,'SEPTIEMBRE')")
        STR_SQL.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (10,'OCTUBRE')")
        STR_SQL.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (11,'NOVIEMBRE')")
        STR_SQL.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (12,'DICIEMBRE')")
        STR_SQL.AppendLine("")
        STR_SQL.AppendLine("--======================= CICLO===================================")
        STR_SQL.AppendLine("WHILE(@ICOUNT <= @MONTHDIFF)")
        STR_SQL.AppendLine("BEGIN")
        STR_SQL.AppendLine("DECLARE @BOOKNAME NVARCHAR(50)")
        STR_SQL.AppendLine("SET @YEAR = CONVERT(VARCHAR, YEAR(@IDATE))")
        STR_SQL.AppendLine("SET @MONTH = CONVERT(VARCHAR, MONTH(@IDATE))")
        STR_SQL.AppendLine("")
        STR_SQL.AppendLine("-- SI EL MES SOLO TIENE UN DIGITO ANTEPONGO UN 0.")
        STR_SQL.AppendLine("IF(LEN(@MONTH) = 1)")
        STR_SQL.AppendLine("SET @MONTH = '0' + @MONTH")
        STR_SQL.AppendLine("")
        STR_SQL.AppendLine("-- GET CFD HEADER TABLE NAME...")
        STR_SQL.AppendLine("SET @BOOKNAME = 'EFACT_CFDS' + @YEAR + @MONTH")
        STR_SQL.AppendLine("SET @INVOICETABLENAME = NULL")
        STR_SQL.AppendLine("SELECT @INVOICETABLENAME = M.TAB_ENC ")
        STR_SQL.AppendLine("FROM DBMAESTRA M")
        STR_SQL.AppendLine("LEFT OUTER JOIN DBCONF_BLOQ B ON (M.CVE_BLOQ = B.CVE_BLOQ)")
        STR_SQL.AppendLine("WHERE RTRIM(B.DES_BLOQ) = RTRIM(@BOOKNAME)")
        STR_SQL.AppendLine("--===========================LLENAMOS TABLA 1===================")
        STR_SQL.AppendLine("IF LEN(RTRIM(@SQL)) > 0")
        STR_SQL.AppendLine("SET @SQL = @SQL + ' UNION '")
        STR_SQL.AppendLine("SET @SQL = N'SELECT F.INVOICEDATE AS FECHA, F.RECEPTORRFC AS RFC_CLIENTE, F.RECEPTORNAME AS NOMBRECOMECIAL, T.TYPEDESCRIPTION AS TIPO_OPERACION,")
        STR_SQL.AppendLine("F.FOLIOSERIES AS SERIE, F.FOLIONUMBER AS FOLIO,[SUBTOTAL],")
        STR_SQL.AppendLine("[IVA],[TOTAL], CASE WHEN F.ISCANCELLED = 0 THEN ''ACTIVO'' ELSE ''CANCELADA'' END AS STATUS,")
        STR_SQL.AppendLine("MONTH(F.INVOICEDATE) AS MES, YEAR(F.INVOICEDATE) AS ANIO, ")
        STR_SQL.AppendLine("CASE WHEN LEN(LTRIM(STR(MONTH(F.INVOICEDATE)))) = 1 THEN ''0'' + LTRIM(STR(MONTH(F.INVOICEDATE)))ELSE   LTRIM(STR(MONTH(F.INVOICEDATE))) END	+'' - '' + M.NOMBREMES AS NOMBREMES")
        STR_SQL.AppendLine("FROM ' + @INVOICETABLENAME + ' F LEFT OUTER JOIN ' + @OPERATIONTYPETABLENAME + ' T ON (F.OPERATIONTYPE = T.NUM_DOC AND T.NUM_DOC > 0) ")
        STR_SQL.AppendLine("LEFT OUTER JOIN #NOMBREMESES M ON (MONTH(F.INVOICEDATE) = M.NUMEROMES)")
        STR_SQL.AppendLine("WHERE DATEADD(DD, DATEDIFF(DD, 0, F.INVOICEDATE), 0) BETWEEN ''' + CONVERT(VARCHAR, @PINITIALDATE, 101) + ''' AND ''' + CONVERT(VARCHAR, @PFINALDATE, 101) + ''' AND F.NUM_DOC > 0 ' ")


        STR_SQL.AppendLine("INSERT INTO #REPORT")
        STR_SQL.AppendLine("EXECUTE SP_EXECUTESQL @SQL")
        STR_SQL.AppendLine("SET @IDATE = DATEADD(MONTH, 1, @IDATE)")
        STR_SQL.AppendLine("SET @ICOUNT = @ICOUNT + 1")
        STR_SQL.AppendLine("End")
        STR_SQL.AppendLine("")
        STR_SQL.AppendLine("")
        STR_SQL.AppendLine("--FILTRO FINAL")
        STR_SQL.AppendLine("SELECT RECEPTORRFC AS [RFC DEL RECEPTOR],RECEPTORNAME AS [NOMBRE DEL RECEPTOR], TYPEDESCRIPTION AS [TIPO DE DOCUMENTO],")
        STR_SQL.AppendLine("FOLIOSERIES AS [SERIE],FOLIONUMBER AS [FOLIO], SUBTOTAL, IVA AS [IVA CALCULADO], TOTAL, ISCANCELLED AS [ESTADO],")
        ' 'ACTIVO' is the text the CASE in the dynamic SELECT writes for ISCANCELLED = 0, so this
        ' keeps only those invoices.
        STR_SQL.AppendLine("NUMEROMES [NUMERO MES], ANIO AS [AÑO], NOMBREMES [MES] FROM #REPORT WHERE ISCANCELLED = 'ACTIVO'")
        STR_SQL.AppendLine("")
        STR_SQL.AppendLine("DROP TABLE #REPORT")
        STR_SQL.AppendLine("DROP TABLE #NOMBREMESES")

        Return STR_SQL.ToString
    End Function


    Public Shared Function GetBasicReportInvoicesConsecutiveScript() As String
        Dim STR_SQL As New StringBuilder
        STR_SQL.AppendLine("--DECLARAMOS LAS VARIABLES QUE UTILIZAREMOS.")
        STR_SQL.AppendLine("DECLARE  @INITABLENAME NVARCHAR(20)")
        STR_SQL.AppendLine("DECLARE  @FINALTABLENAME NVARCHAR(20)")
        STR_SQL.AppendLine("DECLARE @MONTH INT")
        STR_SQL.AppendLine("")
        STR_SQL.AppendLine("Create Table #Results(")
        STR_SQL.AppendLine("FolioSeries VarChar(50) Null,")
        STR_SQL.AppendLine("FolioNumber NVarChar(50) NUll,")
        STR_SQL.AppendLine("InvoiceDate DateTime Null,")
        STR_SQL.AppendLine("IsCancelled Bit Null,")
        STR_SQL.AppendLine("ReceptorName Varchar(200) Null,")
        STR_SQL.AppendLine("SubTotal Float Null,")
        STR_SQL.AppendLine("IVA Float Null,")
        STR_SQL.AppendLine("Total Float Null)")
        STR_SQL.AppendLine("")
        STR_SQL.AppendLine("--OBTENEMOS EL NUMERO DEL MES DE LA FECHA INICIAL")
        ' Builds the month suffix with a zero pad when needed. Month 3 gives the description
        ' ending '03' and month 12 gives one ending '12', which keeps every description the same
        ' width.
        STR_SQL.AppendLine("SET @MONTH = MONTH(@FECHAINICIAL)")
        STR_SQL.AppendLine("IF (@MONTH <= 9)")
        STR_SQL.AppendLine("BEGIN")
        STR_SQL.AppendLine("SET @INITABLENAME = 'EFACT_CFDS' + CAST(YEAR(@FECHAINICIAL) AS NVARCHAR(20)) + '0' + CAST(MONTH(@FECHAINICIAL) AS NVARCHAR(20))")
        STR_SQL.AppendLine("END")
        STR_SQL.AppendLine("ELSE ")
        STR_SQL.AppendLine("BEGIN")
        STR_SQL.AppendLine("SET @INITABLENAME = 'EFACT_CFDS' + CAST(YEAR(@FECHAINICIAL) AS NVARCHAR(20)) + CAST(MONTH(@FECHAINICIAL) AS NVARCHAR(20))")
        STR_SQL.AppendLine("END")
        STR_SQL.AppendLine("")
        STR_SQL.AppendLine("--OBTENEMOS EL NUMERO DEL MES DE LA FECHA FINAL")
        STR_SQL.AppendLine("SET @MONTH = MONTH(@FECHAFINAL)")
        STR_SQL.AppendLine("IF (@MONTH <= 9)")
        STR_SQL.AppendLine("BEGIN")
        STR_SQL.AppendLine("SET @FINALTABLENAME  = 'EFACT_CFDS' + CAST(YEAR(@FECHAFINAL) AS NVARCHAR(20)) + '0'  + CAST(MONTH(@FECHAFINAL) AS NVARCHAR(20))")
        STR_SQL.AppendLine("END")
        STR_SQL.AppendLine("ELSE ")
        STR_SQL.AppendLine("BEGIN")
        STR_SQL.AppendLine("SET @FINALTABLENAME  = 'EFACT_CFDS' + CAST(YEAR(@FECHAFINAL) AS NVARCHAR(20)) + CAST(MONTH(@FECHAFINAL) AS NVARCHAR(20))")
        STR_SQL.AppendLine("END")
        STR_SQL.AppendLine("")
        ' @QUERY is declared NVARCHAR because sp_executesql only accepts Unicode statement text.
        STR_SQL.AppendLine("DECLARE @TABLENAME NVARCHAR(50), @QUERY NVARCHAR(200)")
        STR_SQL.AppendLine("DECLARE #TABLENAMES CURSOR LOCAL ")
        STR_SQL.AppendLine("FOR")
        STR_SQL.AppendLine("")
        ' BETWEEN compares the descriptions as strings. Because the prefix is the same and year
        ' and month have a fixed width, string order matches calendar order. Only blocks with
        ' ESTATUS 'A' are visited.
        STR_SQL.AppendLine("SELECT TAB_ENC FROM DBMAESTRA LEFT OUTER JOIN DBCONF_BLOQ ON (DBMAESTRA.CVE_BLOQ = DBCONF_BLOQ.CVE_BLOQ)")
        STR_SQL.AppendLine("WHERE DES_BLOQ BETWEEN @INITABLENAME AND @FINALTABLENAME AND DBCONF_BLOQ.ESTATUS = 'A' ")
        STR_SQL.AppendLine("")
        STR_SQL.AppendLine("OPEN #TABLENAMES ")
        STR_SQL.AppendLine("FETCH #TABLENAMES ")
        STR_SQL.AppendLine("INTO @TABLENAME")
        STR_SQL.AppendLine("WHILE @@FETCH_STATUS=0")
        STR_SQL.AppendLine("BEGIN")
        STR_SQL.AppendLine("--COMIENZA EL CURSOR")
        ' The INSERT runs inside sp_executesql but can still write to #RESULTS, because temp
        ' tables created by the outer batch are visible to the dynamic batch. The select list
        ' order must match the #Results column order.
        STR_SQL.AppendLine("SET @QUERY =	'INSERT INTO #RESULTS SELECT ' +")
        STR_SQL.AppendLine("'FolioSeries, FolioNumber, ' +")
        STR_SQL.AppendLine("'InvoiceDate, IsCancelled, ' +")
        STR_SQL.AppendLine("'ReceptorName, SubTotal, ' +")
        STR_SQL.AppendLine("'IVA, Total ' +")
        ' Rows in series C are left out of this listing.
        STR_SQL.AppendLine("'FROM '+ @TABLENAME + ' WHERE FOLIOSERIES <> ''C'''")
        STR_SQL.AppendLine("")
        STR_SQL.AppendLine("EXECUTE SP_EXECUTESQL @QUERY")
        STR_SQL.AppendLine("")
        STR_SQL.AppendLine("FETCH #TABLENAMES ")
        STR_SQL.AppendLine("INTO @TABLENAME ")
        STR_SQL.AppendLine("END")
        STR_SQL.AppendLine("CLOSE #TABLENAMES")
        STR_SQL.AppendLine("DEALLOCATE #TABLENAMES")
        STR_SQL.AppendLine("")
        ' Orders by series and then by date, so each series reads in chronological order.
        STR_SQL.AppendLine("SELECT * FROM #RESULTS ORDER BY FOLIOSERIES, INVOICEDATE")
        STR_SQL.AppendLine("DROP TABLE #RESULTS")
        STR_SQL.AppendLine("")

        Return STR_SQL.ToString
    End Function

    ''' <summary>
    ''' Installs or updates SP_GETCFDI from the embedded resource script. Returns True only when the
    ''' script runs. Any failure is rethrown as a new Exception whose message is prefixed with the
    ''' method name, and the original exception is not attached as inner.
    ''' </summary>
    Public Function VerifyGetCFDIProcedure() As Boolean
        Try
            Dim ProcNameConcentrador As String
            ProcNameConcentrador = "SP_GETCFDI"
            Dim ProcedureAction As String = ""
            ' The existence check chooses the verb, so the same resource text works both on first
            ' install and on later updates.
            If SqlHelper.StoreProcedureExists(ProcNameConcentrador) Then
                ProcedureAction = "ALTER PROCEDURE"
            Else
                ProcedureAction = "CREATE PROCEDURE"
            End If

            Dim SQL As String = My.Resources.Resources.SP_GETCFDI
            ' String.Replace is case-sensitive and replaces every occurrence, so the resource must
            ' contain exactly "CREATE PROCEDURE" in upper case, or the unchanged script would fail
            ' once the procedure already exists.
            SqlHelper.ExecuteNonQuery(SQL.Replace("CREATE PROCEDURE", ProcedureAction), CONFIG.SystemConnectionString)
            Return True
        Catch ex As Exception
            ' The message is also written to the console before rethrowing, so it shows up even if
            ' a caller swallows the exception.
            Dim strError As String = String.Format("CLS_BasicReportDAO.VerifyGetCFDIProcedure: {0}", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try

    End Function
    ''' <summary>
    ''' Follows the same CREATE-or-ALTER install as VerifyGetCFDIProcedure, but for
    ''' SP_GETCFDIRECIBIDO and its own resource script.
    ''' </summary>
    Public Function VerifyGetCFDIRecibidoProcedure() As Boolean
        Try
            Dim ProcNameConcentrador As String
            ProcNameConcentrador = "SP_GETCFDIRECIBIDO"
            Dim ProcedureAction As String = ""
            If SqlHelper.StoreProcedureExists(ProcNameConcentrador) Then
                ProcedureAction = "ALTER PROCEDURE"
            Else
                ProcedureAction = "CREATE PROCEDURE"
            End If

            Dim SQL As String = My.Resources.Resources.SP_GETCFDIRECIBIDO
            SqlHelper.ExecuteNonQuery(SQL.Replace("CREATE PROCEDURE", ProcedureAction), CONFIG.SystemConnectionString)
            Return True
        Catch ex As Exception
            Dim strError As String = String.Format("CLS_BasicReportDAO.VerifyGetCFDIRecibidoProcedure: {0}", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try

    End Function

    ''' <summary>
    ''' Installs or updates SP_Fctrk_GetResultFile. Before running the script, it substitutes the
    ''' current physical table names for the received-CFD and certificate header tables, because
    ''' those names are resolved per database.
    ''' </summary>
    Public Shared Sub VerifiySPGetResultFile()
        Try

            Dim ProcNameConcentrador As String
            ProcNameConcentrador = "SP_Fctrk_GetResultFile"
            Dim ProcedureAction As String = ""
            If LORVAVEX.PROCNASA.DataAccess.SqlHelper.StoreProcedureExists(ProcNameConcentrador) Then
                ProcedureAction = "ALTER PROCEDURE"
            Else
                ProcedureAction = "CREATE PROCEDURE"
            End If

            ' Both names are resolved before the script runs. The procedure body is compiled with
            ' whatever text these calls return.
            Dim BookNameComprobantesEnc As String = GetHeaderTableNameConcentrador("eFact_ReceivedCFD", LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            Dim BookNameCertificadoEnc As String = GetHeaderTableNameConcentrador(CLS_CertificadoDAO.BookName, LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)

            Dim SQL As String = My.Resources.Resources.SP_Fctrk_GetResultFile
            ' The verb swap comes first, then the two textual placeholder substitutions. Because
            ' they are plain text replacements, any token in the script that starts with
            ' @COMPROBANTEENC or @CERTIFICADOENC would be replaced as well.
            LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(SQL.Replace("CREATE PROCEDURE", ProcedureAction).Replace("@COMPROBANTEENC", BookNameComprobantesEnc).Replace("@CERTIFICADOENC", BookNameCertificadoEnc), LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)

        Catch ex As Exception

            ' Wraps the failure with the method name, logs it to the console and rethrows with
            ' only the message kept.
            Dim strError As String = String.Format("CLS_BasicReportDAO.VerifiySPGetResultFile: {0}", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)

        End Try

    End Sub

    ''' <summary>
    ''' Follows the same resolve-substitute-install sequence as VerifiySPGetResultFile, but for
    ''' SP_Fctrk_GetImportResult and its own resource script.
    ''' </summary>
    Public Shared Sub VerifiySPGetImportResult()
        Try

            Dim ProcNameConcentrador As String
            ProcNameConcentrador = "SP_Fctrk_GetImportResult"
            Dim ProcedureAction As String = ""
            If LORVAVEX.PROCNASA.DataAccess.SqlHelper.StoreProcedureExists(ProcNameConcentrador) Then
                ProcedureAction = "ALTER PROCEDURE"
            Else
                ProcedureAction = "CREATE PROCEDURE"
            End If

            Dim BookNameComprobantesEnc As String = GetHeaderTableNameConcentrador("eFact_ReceivedCFD", LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            Dim BookNameCertificadoEnc As String = GetHeaderTableNameConcentrador(CLS_CertificadoDAO.BookName, LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)

            Dim SQL As String = My.Resources.Resources.SP_Fctrk_GetImportResult
            ' The placeholders are the same as in VerifiySPGetResultFile, so both procedures are
            ' built against the same two header tables.
            LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(SQL.Replace("CREATE PROCEDURE", ProcedureAction).Replace("@COMPROBANTEENC", BookNameComprobantesEnc).Replace("@CERTIFICADOENC", BookNameCertificadoEnc), LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)

        Catch ex As Exception

            Dim strError As String = String.Format("CLS_BasicReportDAO.VerifiySPGetImportResult: {0}", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)

        End Try

    End Sub

End Class
End Namespace
