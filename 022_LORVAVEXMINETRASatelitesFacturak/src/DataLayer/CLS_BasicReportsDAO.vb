' Builds T-SQL report scripts as strings and installs stored procedures used by the invoice
' reports. The Shared script functions only assemble text. At run time that text finds physical
' table names in DBMAESTRA joined to DBCONF_BLOQ, where a block description such as 'EFACT_CFDS'
' plus year and month leads to the table in TAB_ENC. The scripts use parameters such as
' @PINITIALDATE without declaring them, so the caller must bind them. Three of the scripts walk
' the date range month by month, insert each month's dynamic SELECT into a temp table and return
' one final result set. The four Verify members run resource scripts on
' CONFIG.SystemConnectionString, turning CREATE into ALTER when the procedure already exists, so
' they can be run again.
Imports System.Text
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.PROCNASA.InterfaceLayer
Imports System.Data.SqlClient

Namespace DataLayer

	''' <summary>
	''' Has no fields. Each report script is rebuilt on every call, and the procedure installers
	''' reach the database only through SqlHelper.
	''' </summary>
	Public Class CLS_BasicReportsDAO

		Public Shared Function GetReportRetencionScript() As String
			Return ""
		End Function

		''' <summary>
		''' Obtiene el script necesario para la generación del Libro de Ventas IVA.
		''' </summary>
		''' <returns>String.</returns>
		''' <remarks>
		''' - [30/Ene/08]
		''' </remarks>
		Public Shared Function GetBasicReportScript() As String
			' AppendLine's line breaks matter here: the "--" comment lines end at each break, so
			' joining lines would comment out the statement that follows. Inside the N'...'
			' literal the breaks become part of the dynamic query text.
			Dim strScript As New StringBuilder

			' The caller must bind @PINITIALDATE and @PFINALDATE as datetime parameters, because
			' the script uses them without declaring them.
			strScript.AppendLine("       		-- DECLARACION DE VARIABLES")
			strScript.AppendLine("DECLARE @YEAR VARCHAR(4)	")
			strScript.AppendLine("DECLARE @MONTH VARCHAR(2)")
			strScript.AppendLine("DECLARE @MONTHDIFF INT				-- MONTH DIFFERENCE BETWEEN @PINITIALDATE AND @PFINALDATE")
			strScript.AppendLine("DECLARE @ICOUNT INT					-- ITERATION COUNTER.")
			strScript.AppendLine("DECLARE @IDATE DATETIME				-- ITERATION DATE")
			strScript.AppendLine("DECLARE @OPERATIONTYPETABLENAME NVARCHAR(50);	")
			strScript.AppendLine("DECLARE @SQL NVARCHAR(4000)			-- SQL QUERY BUILDER")
			strScript.AppendLine("DECLARE @INVOICETABLENAME NVARCHAR(50)")
			strScript.AppendLine("-- ASIGNAR A LAS VARIABLES...")
			strScript.AppendLine("SET @SQL = ''")
			' Counts calendar-month boundaries, not elapsed time. A range from any day in November
			' to any day in the following February gives 3, so the loop below runs for counts 0
			' through 3, which is four monthly tables.
			strScript.AppendLine("SET @MONTHDIFF = DATEDIFF(MONTH, @PINITIALDATE, @PFINALDATE)")
			strScript.AppendLine("SET @ICOUNT = 0")
			strScript.AppendLine("")
			strScript.AppendLine("-- GET OPERATION TYPE HEADER TABLE NAME...")
			strScript.AppendLine("DECLARE @BOOKNAMEOPERTYPE NVARCHAR(50)")
			strScript.AppendLine("SET @BOOKNAMEOPERTYPE = 'EFACT_OperType'")
			' The WHERE on B makes this left join behave like an inner join. If several rows
			' match, the assignment keeps one of them. If none match, the variable stays NULL and
			' every monthly query string built from it becomes NULL.
			strScript.AppendLine("SELECT @OPERATIONTYPETABLENAME = M.TAB_ENC ")
			strScript.AppendLine("FROM DBMAESTRA M")
			strScript.AppendLine("LEFT OUTER JOIN DBCONF_BLOQ B ON (M.CVE_BLOQ = B.CVE_BLOQ)")
			strScript.AppendLine("WHERE RTRIM(B.DES_BLOQ) = RTRIM(@BOOKNAMEOPERTYPE)")
			strScript.AppendLine("")
			' Only the year and month of @IDATE are read later. If stepping from day 31 lands on
			' the last day of a shorter month, the next steps move by whole months from there, so
			' no month is skipped.
			strScript.AppendLine("SET @IDATE = @PINITIALDATE")
			strScript.AppendLine("-- Se crea tabla temporal con el resultado de las consultas a las tablas mensuales")
			' INSERT ... EXECUTE fills this table by column position, not by name. The dynamic
			' SELECT must list its 13 expressions in this order; its alias NOMBRECOMECIAL has no
			' effect.
			strScript.AppendLine("CREATE TABLE #REPORT(FECHA DATETIME, RFC_CLIENTE NVARCHAR(20), NOMBRECOMERCIAL NVARCHAR(100), TIPO_OPERACION NVARCHAR(50), SERIE NVARCHAR(10), FOLIO INT, SUBTOTAL FLOAT, IVA FLOAT, TOTAL FLOAT, STATUS NVARCHAR(50), MES INT, ANIO INT, NOMBREMES NVARCHAR(30));")
			strScript.AppendLine("")
			' Created in the outer batch so the SQL run by SP_EXECUTESQL can join it. A temp table
			' created in a calling scope is visible in the nested one.
			strScript.AppendLine("			CREATE TABLE #NOMBREMESES (NUMEROMES INT, NOMBREMES NVARCHAR(50))")
			strScript.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (1,'ENERO')")
			strScript.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (2,'FEBRERO')")
			strScript.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (3,'MARZO')")
			strScript.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (4,'ABRIL')")
			strScript.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (5,'MAYO')")
			strScript.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (6,'JUNIO')")
			strScript.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (7,'JULIO')")
			strScript.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (8,'AGOSTO')")
			strScript.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (9,'SEPTIEMBRE')")
			strScript.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (10,'OCTUBRE')")
			strScript.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (11,'NOVIEMBRE')")
			strScript.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (12,'DICIEMBRE')")
			strScript.AppendLine("")
			strScript.AppendLine("--======================= CICLO===================================")
			' Includes both end months. If the final date is in an earlier month than the initial
			' date, @MONTHDIFF is negative, the loop never runs and the final SELECT returns no
			' rows.
			strScript.AppendLine("WHILE(@ICOUNT <= @MONTHDIFF)")
			strScript.AppendLine("BEGIN")
			' T-SQL variables belong to the whole batch, so this DECLARE inside the loop does not
			' reset anything. The SET below supplies the value on each pass.
			strScript.AppendLine("DECLARE @BOOKNAME NVARCHAR(50)")
			strScript.AppendLine("SET @YEAR = CONVERT(VARCHAR, YEAR(@IDATE))")
			strScript.AppendLine("SET @MONTH = CONVERT(VARCHAR, MONTH(@IDATE))")
			strScript.AppendLine("")
			strScript.AppendLine("-- SI EL MES SOLO TIENE UN DIGITO ANTEPONGO UN 0.")
			' Pads the month to two digits so it matches the block names. Month 7 gives '07', so
			' the lookup is for 'EFACT_CFDS' plus the four-digit year plus '07'; month 11 is left
			' as it is.
			strScript.AppendLine("IF(LEN(@MONTH) = 1)")
			strScript.AppendLine("SET @MONTH = '0' + @MONTH")
			strScript.AppendLine("")
			strScript.AppendLine("-- GET CFD HEADER TABLE NAME...")
			strScript.AppendLine("SET @BOOKNAME = 'EFACT_CFDS' + @YEAR + @MONTH")
			' If no block matches, SELECT assignment leaves @INVOICETABLENAME holding its previous
			' value, so it is set to NULL first: a month without a table then makes @SQL NULL, which
			' SP_EXECUTESQL runs as nothing.
			strScript.AppendLine("SET @INVOICETABLENAME = NULL")
			strScript.AppendLine("SELECT @INVOICETABLENAME = M.TAB_ENC ")
			strScript.AppendLine("FROM DBMAESTRA M")
			strScript.AppendLine("LEFT OUTER JOIN DBCONF_BLOQ B ON (M.CVE_BLOQ = B.CVE_BLOQ)")
			strScript.AppendLine("WHERE RTRIM(B.DES_BLOQ) = RTRIM(@BOOKNAME)")
			strScript.AppendLine("--===========================LLENAMOS TABLA 1===================")
			' Any text placed in @SQL here is replaced by the SET that follows, so each pass runs
			' only that month's SELECT.
			strScript.AppendLine("IF LEN(RTRIM(@SQL)) > 0")
			strScript.AppendLine("SET @SQL = @SQL + ' UNION '")
			' Table names cannot be passed as parameters, so they are concatenated into the text.
			' Doubled quotes such as ''ACTIVO'' become single quotes inside the dynamic query.
			' ISCANCELLED = 0 maps to ACTIVO; any other value, including NULL, maps to CANCELADA.
			strScript.AppendLine("SET @SQL = N'SELECT F.INVOICEDATE AS FECHA, F.RECEPTORRFC AS RFC_CLIENTE, F.RECEPTORNAME AS NOMBRECOMECIAL, T.TYPEDESCRIPTION AS TIPO_OPERACION,")
			strScript.AppendLine("F.FOLIOSERIES AS SERIE, F.FOLIONUMBER AS FOLIO,[SUBTOTAL],")
			strScript.AppendLine("[IVA],[TOTAL], CASE WHEN F.ISCANCELLED = 0 THEN ''ACTIVO'' ELSE ''CANCELADA'' END AS STATUS,")
			strScript.AppendLine("MONTH(F.INVOICEDATE) AS MES, YEAR(F.INVOICEDATE) AS ANIO, ")
			' STR right-pads to ten characters, so LTRIM is needed before the length test. Month 3
			' gives '3', which is padded to '03' and joined as '03 - MARZO'.
			strScript.AppendLine("CASE WHEN LEN(LTRIM(STR(MONTH(F.INVOICEDATE)))) = 1 THEN ''0'' + LTRIM(STR(MONTH(F.INVOICEDATE)))ELSE   LTRIM(STR(MONTH(F.INVOICEDATE))) END	+'' - '' + M.NOMBREMES AS NOMBREMES")
			' The join also requires T.NUM_DOC > 0, so operation-type rows with NUM_DOC of zero or
			' less never attach to an invoice.
			strScript.AppendLine("FROM ' + @INVOICETABLENAME + ' F LEFT OUTER JOIN ' + @OPERATIONTYPETABLENAME + ' T ON (F.OPERATIONTYPE = T.NUM_DOC AND T.NUM_DOC > 0) ")
			strScript.AppendLine("LEFT OUTER JOIN #NOMBREMESES M ON (MONTH(F.INVOICEDATE) = M.NUMEROMES)")
			' DATEADD/DATEDIFF removes the time of day, and BETWEEN includes both ends, so the
			' first and last days count in full. Every monthly table is trimmed to the whole
			' requested range. With style 101 the bounds are written as mm/dd/yyyy text. Comparing
			' TypeDescription to 'RECIBOS DE NOMINA' with <> is not true when it is NULL, so
			' invoices with no matching operation type are also left out.
			strScript.AppendLine("WHERE DATEADD(DD, DATEDIFF(DD, 0, F.INVOICEDATE), 0) BETWEEN ''' + CONVERT(VARCHAR, @PINITIALDATE, 101) + ''' AND ''' + CONVERT(VARCHAR, @PFINALDATE, 101) + ''' AND F.NUM_DOC > 0 AND T.TypeDescription <> ''RECIBOS DE NOMINA'' ' ")
			strScript.AppendLine("INSERT INTO #REPORT")
			strScript.AppendLine("EXECUTE SP_EXECUTESQL @SQL")
			' Moves @IDATE forward one month and raises the counter. Together these decide which
			' monthly table the next pass reads.
			strScript.AppendLine("SET @IDATE = DATEADD(MONTH, 1, @IDATE)")
			strScript.AppendLine("SET @ICOUNT = @ICOUNT + 1")
			strScript.AppendLine("End")
			strScript.AppendLine("")
			strScript.AppendLine("")
			' STATUS is returned twice, once renamed [ESTADO] and once under its own name.
			' Consumers that read by column name or position see both.
			strScript.AppendLine("SELECT Fecha, RFC_CLIENTE AS [RFC CLIENTE], NOMBRECOMERCIAL AS [NOMBRE COMERCIAL], TIPO_OPERACION AS [TIPO DE OPERACION],")
			strScript.AppendLine("SERIE, FOLIO, SUBTOTAL, IVA AS [IVA CALCULADO], TOTAL,STATUS AS [ESTADO], MES AS [NUMERO MES], ANIO AS [AÑO], NOMBREMES AS [MES],STATUS FROM #REPORT")
			' Temp tables last until the connection closes. Without these drops, a second run on
			' the same connection would fail at CREATE TABLE #REPORT.
			strScript.AppendLine("DROP TABLE #REPORT")
			strScript.AppendLine("DROP TABLE #NOMBREMESES")

			Return strScript.ToString
		End Function

		''' <summary>
		''' Obtiene el script necesario para la generación del Libro de Ventas IVA.
		''' </summary>
		''' <returns>String.</returns>
		''' <remarks>
		''' - [30/Ene/08]
		''' </remarks>
		Public Shared Function GetBasicReportByClientScript() As String
			' Uses the same monthly loop as GetBasicReportScript, with three differences: there is
			' no payroll-receipt exclusion, the #REPORT columns take their names from the source
			' fields, and a final filter uses @PRFCCLIENTE, which the caller must also bind.
			Dim strScript As New StringBuilder

			strScript.AppendLine("       		-- DECLARACION DE VARIABLES")
			strScript.AppendLine("DECLARE @YEAR VARCHAR(4)	")
			strScript.AppendLine("DECLARE @MONTH VARCHAR(2)")
			strScript.AppendLine("DECLARE @MONTHDIFF INT				-- MONTH DIFFERENCE BETWEEN @PINITIALDATE AND @PFINALDATE")
			strScript.AppendLine("DECLARE @ICOUNT INT					-- ITERATION COUNTER.")
			strScript.AppendLine("DECLARE @IDATE DATETIME				-- ITERATION DATE")
			strScript.AppendLine("DECLARE @OPERATIONTYPETABLENAME NVARCHAR(50);	")
			strScript.AppendLine("DECLARE @SQL NVARCHAR(4000)			-- SQL QUERY BUILDER")
			strScript.AppendLine("DECLARE @INVOICETABLENAME NVARCHAR(50)")
			strScript.AppendLine("-- ASIGNAR A LAS VARIABLES...")
			strScript.AppendLine("SET @SQL = ''")
			strScript.AppendLine("SET @MONTHDIFF = DATEDIFF(MONTH, @PINITIALDATE, @PFINALDATE)")
			strScript.AppendLine("SET @ICOUNT = 0")
			strScript.AppendLine("")
			strScript.AppendLine("-- GET OPERATION TYPE HEADER TABLE NAME...")
			strScript.AppendLine("DECLARE @BOOKNAMEOPERTYPE NVARCHAR(50)")
			strScript.AppendLine("SET @BOOKNAMEOPERTYPE = 'EFACT_OperType'")
			strScript.AppendLine("SELECT @OPERATIONTYPETABLENAME = M.TAB_ENC ")
			strScript.AppendLine("FROM DBMAESTRA M")
			strScript.AppendLine("LEFT OUTER JOIN DBCONF_BLOQ B ON (M.CVE_BLOQ = B.CVE_BLOQ)")
			strScript.AppendLine("WHERE RTRIM(B.DES_BLOQ) = RTRIM(@BOOKNAMEOPERTYPE)")
			strScript.AppendLine("")
			strScript.AppendLine("SET @IDATE = @PINITIALDATE")
			strScript.AppendLine("-- Se crea tabla temporal con el resultado de las consultas a las tablas mensuales")
			' ISCANCELLED is NVARCHAR because it receives the 'ACTIVO'/'CANCELADA' text produced
			' by the CASE, not the source bit. Columns are filled by position.
			strScript.AppendLine("CREATE TABLE #REPORT(INVOICEDATE DATETIME, RECEPTORRFC NVARCHAR(20), RECEPTORNAME NVARCHAR(100), TYPEDESCRIPTION NVARCHAR(50), FOLIOSERIES NVARCHAR(10), FOLIONUMBER INT, SUBTOTAL FLOAT, IVA FLOAT, TOTAL FLOAT, ISCANCELLED NVARCHAR(50), NUMEROMES INT, ANIO INT, NOMBREMES NVARCHAR(30));")
			strScript.AppendLine("")
			strScript.AppendLine("			CREATE TABLE #NOMBREMESES (NUMEROMES INT, NOMBREMES NVARCHAR(50))")
			strScript.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (1,'ENERO')")
			strScript.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (2,'FEBRERO')")
			strScript.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (3,'MARZO')")
			strScript.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (4,'ABRIL')")
			strScript.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (5,'MAYO')")
			strScript.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (6,'JUNIO')")
			strScript.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (7,'JULIO')")
			strScript.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (8,'AGOSTO')")
			strScript.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (9,'SEPTIEMBRE')")
			strScript.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (10,'OCTUBRE')")
			strScript.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (11,'NOVIEMBRE')")
			strScript.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (12,'DICIEMBRE')")
			strScript.AppendLine("")
			strScript.AppendLine("--======================= CICLO===================================")
			strScript.AppendLine("WHILE(@ICOUNT <= @MONTHDIFF)")
			strScript.AppendLine("BEGIN")
			strScript.AppendLine("DECLARE @BOOKNAME NVARCHAR(50)")
			strScript.AppendLine("SET @YEAR = CONVERT(VARCHAR, YEAR(@IDATE))")
			strScript.AppendLine("SET @MONTH = CONVERT(VARCHAR, MONTH(@IDATE))")
			strScript.AppendLine("")
			strScript.AppendLine("-- SI EL MES SOLO TIENE UN DIGITO ANTEPONGO UN 0.")
			strScript.AppendLine("IF(LEN(@MONTH) = 1)")
			strScript.AppendLine("SET @MONTH = '0' + @MONTH")
			strScript.AppendLine("")
			strScript.AppendLine("-- GET CFD HEADER TABLE NAME...")
			strScript.AppendLine("SET @BOOKNAME = 'EFACT_CFDS' + @YEAR + @MONTH")
			strScript.AppendLine("SET @INVOICETABLENAME = NULL")
			strScript.AppendLine("SELECT @INVOICETABLENAME = M.TAB_ENC ")
			strScript.AppendLine("FROM DBMAESTRA M")
			strScript.AppendLine("LEFT OUTER JOIN DBCONF_BLOQ B ON (M.CVE_BLOQ = B.CVE_BLOQ)")
			strScript.AppendLine("WHERE RTRIM(B.DES_BLOQ) = RTRIM(@BOOKNAME)")
			strScript.AppendLine("--===========================LLENAMOS TABLA 1===================")
			strScript.AppendLine("IF LEN(RTRIM(@SQL)) > 0")
			strScript.AppendLine("SET @SQL = @SQL + ' UNION '")
			strScript.AppendLine("SET @SQL = N'SELECT F.INVOICEDATE AS FECHA, F.RECEPTORRFC AS RFC_CLIENTE, F.RECEPTORNAME AS NOMBRECOMECIAL, T.TYPEDESCRIPTION AS TIPO_OPERACION,")
			strScript.AppendLine("F.FOLIOSERIES AS SERIE, F.FOLIONUMBER AS FOLIO,[SUBTOTAL],")
			strScript.AppendLine("[IVA],[TOTAL], CASE WHEN F.ISCANCELLED = 0 THEN ''ACTIVO'' ELSE ''CANCELADA'' END AS STATUS,")
			strScript.AppendLine("MONTH(F.INVOICEDATE) AS MES, YEAR(F.INVOICEDATE) AS ANIO, ")
			strScript.AppendLine("CASE WHEN LEN(LTRIM(STR(MONTH(F.INVOICEDATE)))) = 1 THEN ''0'' + LTRIM(STR(MONTH(F.INVOICEDATE)))ELSE   LTRIM(STR(MONTH(F.INVOICEDATE))) END	+'' - '' + M.NOMBREMES AS NOMBREMES")
			strScript.AppendLine("FROM ' + @INVOICETABLENAME + ' F LEFT OUTER JOIN ' + @OPERATIONTYPETABLENAME + ' T ON (F.OPERATIONTYPE = T.NUM_DOC AND T.NUM_DOC > 0) ")
			strScript.AppendLine("LEFT OUTER JOIN #NOMBREMESES M ON (MONTH(F.INVOICEDATE) = M.NUMEROMES)")
			' Has no operation-type condition, so invoices without a matching type are kept, with
			' TYPEDESCRIPTION set to NULL.
			strScript.AppendLine("WHERE DATEADD(DD, DATEDIFF(DD, 0, F.INVOICEDATE), 0) BETWEEN ''' + CONVERT(VARCHAR, @PINITIALDATE, 101) + ''' AND ''' + CONVERT(VARCHAR, @PFINALDATE, 101) + ''' AND F.NUM_DOC > 0 ' ")
			strScript.AppendLine("INSERT INTO #REPORT")
			strScript.AppendLine("EXECUTE SP_EXECUTESQL @SQL")
			strScript.AppendLine("SET @IDATE = DATEADD(MONTH, 1, @IDATE)")
			strScript.AppendLine("SET @ICOUNT = @ICOUNT + 1")
			strScript.AppendLine("End")
			strScript.AppendLine("")
			strScript.AppendLine("")
			strScript.AppendLine("--FILTRO FINAL")
			' An empty or all-space RFC returns every row. Any other value returns exact matches
			' on RECEPTORRFC. A NULL @PRFCCLIENTE makes the IF test unknown, so it goes to the
			' ELSE branch, where comparing with = NULL returns no rows.
			strScript.AppendLine("IF RTRIM(@PRFCCLIENTE) = ''")
			strScript.AppendLine("SELECT INVOICEDATE AS FECHA, RECEPTORRFC AS  [RFC DEL RECEPTOR] , RECEPTORNAME AS [NOMBRE COMERCIAL], TYPEDESCRIPTION AS [TIPO DE DOCUMENTO],")
			strScript.AppendLine("FOLIOSERIES AS SERIE, FOLIONUMBER AS FOLIO, SUBTOTAL, IVA AS [IVA CALCULADO], TOTAL, ISCANCELLED AS ESTADO, NUMEROMES AS [NUMERO MES],")
			strScript.AppendLine("ANIO AS AÑO, NOMBREMES AS [MES] FROM #REPORT")
			strScript.AppendLine("ELSE")
			strScript.AppendLine("SELECT INVOICEDATE AS FECHA, RECEPTORRFC AS  [RFC DEL RECEPTOR] , RECEPTORNAME AS [NOMBRE COMERCIAL], TYPEDESCRIPTION AS [TIPO DE DOCUMENTO],")
			strScript.AppendLine("FOLIOSERIES AS SERIE, FOLIONUMBER AS FOLIO, SUBTOTAL, IVA AS [IVA CALCULADO], TOTAL, ISCANCELLED AS ESTADO, NUMEROMES AS [NUMERO MES],")
			strScript.AppendLine("ANIO AS AÑO, NOMBREMES AS [MES] FROM #REPORT WHERE RECEPTORRFC = @PRFCCLIENTE")
			strScript.AppendLine("")
			strScript.AppendLine("DROP TABLE #REPORT")
			strScript.AppendLine("DROP TABLE #NOMBREMESES")

			Return strScript.ToString
		End Function

		''' <summary>
		''' Obtiene el query que consulta los productos facturados a un cliente en un rango de fecha
		''' </summary>
		Public Shared Function GetBasicReportProdByClientScript() As String
			' The caller binds @FECHA_I and @FECHA_F as dd/mm/yyyy text and @RFC as the client
			' RFC. The script unions one grouped query per invoice series and runs it as a single
			' statement.
			Dim strQuery As New StringBuilder

			strQuery.AppendLine("-- DECLARACION DE VARIABLES")
			strQuery.AppendLine("DECLARE @QUERY NVARCHAR(4000),")
			strQuery.AppendLine("@QUERYCONSULTA NVARCHAR(MAX),")
			strQuery.AppendLine("@PRODENC NVARCHAR(20),")
			strQuery.AppendLine("@PREFENC NVARCHAR(20),")
			strQuery.AppendLine("@PREFDET NVARCHAR(20),")
			strQuery.AppendLine("@SERIE AS NVARCHAR(20),")
			strQuery.AppendLine("@IDATE AS NVARCHAR(25),")
			strQuery.AppendLine("@FDATE AS NVARCHAR(25),")
			strQuery.AppendLine("@CONT AS INTEGER")
			' Only an active 'EPRODUCT' block is used. TOP 1 keeps the subquery to one block even
			' if several match.
			strQuery.AppendLine("SELECT @PRODENC = TAB_ENC FROM DBMAESTRA WHERE CVE_BLOQ = (SELECT top 1 CVE_BLOQ FROM DBCONF_BLOQ WHERE DES_BLOQ = 'EPRODUCT' AND ESTATUS ='A')")
			strQuery.AppendLine("CREATE TABLE #TEMP (SERIE NVARCHAR(50))")
			' The inner subquery is compared with =, so more than one 'eFact_Folios' block raises
			' a runtime error. Only series whose OperationType is 1 are read into #TEMP.
			strQuery.AppendLine("SET @QUERY = N'SELECT SERIES FROM '+(SELECT TAB_ENC FROM DBMAESTRA WHERE CVE_BLOQ = (SELECT CVE_BLOQ FROM DBCONF_BLOQ WHERE DES_BLOQ = 'eFact_Folios')) + ' WHERE OperationType = 1;'")
			strQuery.AppendLine("INSERT INTO #TEMP  EXEC(@QUERY);")
			' Style 103 reads the text as day/month/year, so '05/03/yyyy' means the fifth of
			' March. The value is then cast back to NVARCHAR so it can be written into the dynamic
			' query.
			strQuery.AppendLine("SET @IDATE = CAST((SELECT CONVERT (datetime, @FECHA_I,103)) AS NVARCHAR)")
			strQuery.AppendLine("SET @FDATE = CAST((SELECT CONVERT (datetime, @FECHA_F,103)) AS NVARCHAR)")
			strQuery.AppendLine("SET @CONT = 0")
			strQuery.AppendLine("SET @QUERYCONSULTA = ''")
			' A GLOBAL cursor stays defined on the connection until the DEALLOCATE below. A second
			' run on the same connection that did not get that far would fail when it declares the
			' cursor again.
			strQuery.AppendLine("DECLARE #CURSORSERIES CURSOR GLOBAL")
			strQuery.AppendLine("FOR SELECT SERIE FROM #TEMP")
			strQuery.AppendLine("OPEN #CURSORSERIES")
			strQuery.AppendLine("FETCH #CURSORSERIES into @SERIE")
			strQuery.AppendLine("WHILE(@@fetch_status=0)")
			strQuery.AppendLine("BEGIN")
			strQuery.AppendLine("DECLARE @TableClient nvarchar(40)= (select top 1 TAB_ENC FROM dbMAESTRA where CVE_BLOQ=(select top 1 CVE_BLOQ from dbconf_bloq where des_bloq='eClient'))")
			' Finds the header and detail tables for the current series through a LIKE on the
			' block description. The subquery is compared with =, so more than one matching block
			' raises an error.
			strQuery.AppendLine("SELECT @PREFENC = TAB_ENC,@PREFDET = TAB_DET FROM DBMAESTRA WHERE CVE_BLOQ = (SELECT CVE_BLOQ FROM DBCONF_BLOQ WHERE DES_BLOQ LIKE '%eFact_S'+@SERIE+'09%')")
			' @CONT counts the series already added, so UNION goes only between blocks. UNION,
			' unlike UNION ALL, merges identical grouped rows that come from different series.
			strQuery.AppendLine("IF @CONT>0 BEGIN")
			strQuery.AppendLine("SET @QUERYCONSULTA = @QUERYCONSULTA + ' UNION '")
			strQuery.AppendLine("End")
			strQuery.AppendLine("SET @QUERYCONSULTA = @QUERYCONSULTA +  N'")
			' Grouping by client, product key, unit value, description and unit gives one row per
			' distinct product line, with quantity, amount and IVA summed.
			strQuery.AppendLine("SELECT client.nombrecomercial AS [CLIENTE],producto.clave AS [No IDENTIFICACION],preD.medida as [UNIDAD],preD.valorunitario AS [VALOR UNITARIO],preD.descripcion AS [DESCRIPCION],sum(preD.cantidad) AS [CANTIDAD],sum(preD.importe) AS [IMPORTE],sum(preD.IvaImporteDET) as [IVA]")
			strQuery.AppendLine("FROM '+ @PREFENC +' preE left outer join '+ @PREFDET +' preD ")
			strQuery.AppendLine("ON preE.num_doc = preD.num_doc left outer join '+@PRODENC+' producto ")
			strQuery.AppendLine("ON preD.descripcion = producto.descripcion left outer join '+@TableClient+' client ")
			strQuery.AppendLine("ON preE.RFC = client.RFC ")
			' Doubling every single quote keeps the RFC inside its quoted literal: an RFC with one
			' quote is written with two. Because this filter is on client.RFC, only detail rows
			' that joined to a client are kept.
			strQuery.AppendLine("WHERE client.RFC = '''+REPLACE(@RFC,'''','''''')+'''")
			strQuery.AppendLine("AND")
			' Both sides are truncated to whole days, and the two comparisons include both ends,
			' so invoices stamped at any time on the first or last day count.
			strQuery.AppendLine("DATEADD(DD, DATEDIFF(DD, 0, preE.fechatimbrado), 0) >= DATEADD(DD, DATEDIFF(DD, 0, ''' + @IDATE + '''), 0)")
			strQuery.AppendLine("AND")
			strQuery.AppendLine("DATEADD(DD, DATEDIFF(DD, 0, preE.fechatimbrado), 0) <= DATEADD(DD, DATEDIFF(DD, 0, ''' + @FDATE + '''), 0)")
			strQuery.AppendLine("GROUP BY client.nombrecomercial, producto.clave,preD.valorunitario,preD.descripcion,preD.medida'")
			strQuery.AppendLine("SET @CONT=@CONT+1")
			strQuery.AppendLine("FETCH #CURSORSERIES INTO @SERIE")
			strQuery.AppendLine("End")
			strQuery.AppendLine("CLOSE #CURSORSERIES")
			strQuery.AppendLine("DEALLOCATE #CURSORSERIES")
			' #TEMP can be dropped before the EXEC because the final query reads only the series
			' tables, not #TEMP.
			strQuery.AppendLine("DROP TABLE #TEMP")
			strQuery.AppendLine("--PRINT @QUERYCONSULTA")
			' Returns the single combined result set. If #TEMP held no series, @QUERYCONSULTA is
			' still empty, nothing is executed and no result set comes back.
			strQuery.AppendLine("EXEC(@QUERYCONSULTA);")

			Return strQuery.ToString
		End Function

		'Script para la consulta de clientes y total de notas
		Public Shared Function GetBasicReportByClienteMayorScript() As String
			' Forwards the caller's @PINITIALDATE and @PFINALDATE to usp_RPT_GENERATABLAFACTURA.
			' The result is whatever that procedure returns.
			Dim strScript As New StringBuilder

			strScript.AppendLine("       		-- MANDA LLAMAR AL STORE MAESTRO")
			strScript.AppendLine("execute usp_RPT_GENERATABLAFACTURA  @PINITIALDATE, @PFINALDATE")


			Return strScript.ToString
		End Function


		Public Shared Function GetBasicReportCFDsActvs() As String
			' Uses the same monthly loop as GetBasicReportByClientScript, without the
			' payroll-receipt exclusion, and allows longer receptor names (500 characters).
			Dim strScript As New StringBuilder

			strScript.AppendLine("       		-- DECLARACION DE VARIABLES")
			strScript.AppendLine("DECLARE @YEAR VARCHAR(4)	")
			strScript.AppendLine("DECLARE @MONTH VARCHAR(2)")
			strScript.AppendLine("DECLARE @MONTHDIFF INT				-- MONTH DIFFERENCE BETWEEN @PINITIALDATE AND @PFINALDATE")
			strScript.AppendLine("DECLARE @ICOUNT INT					-- ITERATION COUNTER.")
			strScript.AppendLine("DECLARE @IDATE DATETIME				-- ITERATION DATE")
			strScript.AppendLine("DECLARE @OPERATIONTYPETABLENAME NVARCHAR(50);	")
			strScript.AppendLine("DECLARE @SQL NVARCHAR(4000)			-- SQL QUERY BUILDER")
			strScript.AppendLine("DECLARE @INVOICETABLENAME NVARCHAR(50)")
			strScript.AppendLine("-- ASIGNAR A LAS VARIABLES...")
			strScript.AppendLine("SET @SQL = ''")
			strScript.AppendLine("SET @MONTHDIFF = DATEDIFF(MONTH, @PINITIALDATE, @PFINALDATE)")
			strScript.AppendLine("SET @ICOUNT = 0")
			strScript.AppendLine("")
			strScript.AppendLine("-- GET OPERATION TYPE HEADER TABLE NAME...")
			strScript.AppendLine("DECLARE @BOOKNAMEOPERTYPE NVARCHAR(50)")
			strScript.AppendLine("SET @BOOKNAMEOPERTYPE = 'EFACT_OperType'")
			strScript.AppendLine("SELECT @OPERATIONTYPETABLENAME = M.TAB_ENC ")
			strScript.AppendLine("FROM DBMAESTRA M")
			strScript.AppendLine("LEFT OUTER JOIN DBCONF_BLOQ B ON (M.CVE_BLOQ = B.CVE_BLOQ)")
			strScript.AppendLine("WHERE RTRIM(B.DES_BLOQ) = RTRIM(@BOOKNAMEOPERTYPE)")
			strScript.AppendLine("")
			strScript.AppendLine("SET @IDATE = @PINITIALDATE")
			strScript.AppendLine("-- Se crea tabla temporal con el resultado de las consultas a las tablas mensuales")
			strScript.AppendLine("CREATE TABLE #REPORT(INVOICEDATE DATETIME, RECEPTORRFC NVARCHAR(20), RECEPTORNAME NVARCHAR(500), TYPEDESCRIPTION NVARCHAR(50), FOLIOSERIES NVARCHAR(10), FOLIONUMBER INT, SUBTOTAL FLOAT, IVA FLOAT, TOTAL FLOAT, ISCANCELLED NVARCHAR(50), NUMEROMES INT, ANIO INT, NOMBREMES NVARCHAR(30));")
			strScript.AppendLine("")
			strScript.AppendLine("			CREATE TABLE #NOMBREMESES (NUMEROMES INT, NOMBREMES NVARCHAR(50))")
			strScript.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (1,'ENERO')")
			strScript.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (2,'FEBRERO')")
			strScript.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (3,'MARZO')")
			strScript.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (4,'ABRIL')")
			strScript.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (5,'MAYO')")
			strScript.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (6,'JUNIO')")
			strScript.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (7,'JULIO')")
			strScript.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (8,'AGOSTO')")
			strScript.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (9,'SEPTIEMBRE')")
			strScript.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (10,'OCTUBRE')")
			strScript.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (11,'NOVIEMBRE')")
			strScript.AppendLine("INSERT INTO #NOMBREMESES (NUMEROMES,NOMBREMES) VALUES (12,'DICIEMBRE')")
			strScript.AppendLine("")
			strScript.AppendLine("--======================= CICLO===================================")
			strScript.AppendLine("WHILE(@ICOUNT <= @MONTHDIFF)")
			strScript.AppendLine("BEGIN")
			strScript.AppendLine("DECLARE @BOOKNAME NVARCHAR(50)")
			strScript.AppendLine("SET @YEAR = CONVERT(VARCHAR, YEAR(@IDATE))")
			strScript.AppendLine("SET @MONTH = CONVERT(VARCHAR, MONTH(@IDATE))")
			strScript.AppendLine("")
			strScript.AppendLine("-- SI EL MES SOLO TIENE UN DIGITO ANTEPONGO UN 0.")
			strScript.AppendLine("IF(LEN(@MONTH) = 1)")
			strScript.AppendLine("SET @MONTH = '0' + @MONTH")
			strScript.AppendLine("")
			strScript.AppendLine("-- GET CFD HEADER TABLE NAME...")
			strScript.AppendLine("SET @BOOKNAME = 'EFACT_CFDS' + @YEAR + @MONTH")
			strScript.AppendLine("SET @INVOICETABLENAME = NULL")
			strScript.AppendLine("SELECT @INVOICETABLENAME = M.TAB_ENC ")
			strScript.AppendLine("FROM DBMAESTRA M")
			strScript.AppendLine("LEFT OUTER JOIN DBCONF_BLOQ B ON (M.CVE_BLOQ = B.CVE_BLOQ)")
			strScript.AppendLine("WHERE RTRIM(B.DES_BLOQ) = RTRIM(@BOOKNAME)")
			strScript.AppendLine("--===========================LLENAMOS TABLA 1===================")
			strScript.AppendLine("IF LEN(RTRIM(@SQL)) > 0")
			strScript.AppendLine("SET @SQL = @SQL + ' UNION '")
			strScript.AppendLine("SET @SQL = N'SELECT F.INVOICEDATE AS FECHA, F.RECEPTORRFC AS RFC_CLIENTE, F.RECEPTORNAME AS NOMBRECOMECIAL, T.TYPEDESCRIPTION AS TIPO_OPERACION,")
			strScript.AppendLine("F.FOLIOSERIES AS SERIE, F.FOLIONUMBER AS FOLIO,[SUBTOTAL],")
			strScript.AppendLine("[IVA],[TOTAL], CASE WHEN F.ISCANCELLED = 0 THEN ''ACTIVO'' ELSE ''CANCELADA'' END AS STATUS,")
			strScript.AppendLine("MONTH(F.INVOICEDATE) AS MES, YEAR(F.INVOICEDATE) AS ANIO, ")
			strScript.AppendLine("CASE WHEN LEN(LTRIM(STR(MONTH(F.INVOICEDATE)))) = 1 THEN ''0'' + LTRIM(STR(MONTH(F.INVOICEDATE)))ELSE   LTRIM(STR(MONTH(F.INVOICEDATE))) END	+'' - '' + M.NOMBREMES AS NOMBREMES")
			strScript.AppendLine("FROM ' + @INVOICETABLENAME + ' F LEFT OUTER JOIN ' + @OPERATIONTYPETABLENAME + ' T ON (F.OPERATIONTYPE = T.NUM_DOC AND T.NUM_DOC > 0) ")
			strScript.AppendLine("LEFT OUTER JOIN #NOMBREMESES M ON (MONTH(F.INVOICEDATE) = M.NUMEROMES)")
			strScript.AppendLine("WHERE DATEADD(DD, DATEDIFF(DD, 0, F.INVOICEDATE), 0) BETWEEN ''' + CONVERT(VARCHAR, @PINITIALDATE, 101) + ''' AND ''' + CONVERT(VARCHAR, @PFINALDATE, 101) + ''' AND F.NUM_DOC > 0 ' ")
			strScript.AppendLine("INSERT INTO #REPORT")
			strScript.AppendLine("EXECUTE SP_EXECUTESQL @SQL")
			strScript.AppendLine("SET @IDATE = DATEADD(MONTH, 1, @IDATE)")
			strScript.AppendLine("SET @ICOUNT = @ICOUNT + 1")
			strScript.AppendLine("End")
			strScript.AppendLine("")
			strScript.AppendLine("")
			strScript.AppendLine("--FILTRO FINAL")
			strScript.AppendLine("SELECT RECEPTORRFC AS [RFC DEL RECEPTOR],RECEPTORNAME AS [NOMBRE DEL RECEPTOR], TYPEDESCRIPTION AS [TIPO DE DOCUMENTO],")
			strScript.AppendLine("FOLIOSERIES AS [SERIE],FOLIONUMBER AS [FOLIO], SUBTOTAL, IVA AS [IVA CALCULADO], TOTAL, ISCANCELLED AS [ESTADO],")
			' Keeps only rows whose source ISCANCELLED was 0. NULL was already mapped to
			' 'CANCELADA' by the CASE, so those rows are excluded too.
			strScript.AppendLine("NUMEROMES [NUMERO MES], ANIO AS [AÑO], NOMBREMES [MES] FROM #REPORT WHERE ISCANCELLED = 'ACTIVO'")
			strScript.AppendLine("")
			strScript.AppendLine("DROP TABLE #REPORT")
			strScript.AppendLine("DROP TABLE #NOMBREMESES")

			Return strScript.ToString
		End Function

		Public Shared Function GetBasicReportInvoicesConsecutiveScript() As String
			' The caller binds @FECHAINICIAL and @FECHAFINAL. Unlike the monthly loops, there is
			' no date filter inside each table, so every invoice in each selected month is
			' returned.
			Dim strScript As New StringBuilder

			strScript.AppendLine("--DECLARAMOS LAS VARIABLES QUE UTILIZAREMOS.")
			strScript.AppendLine("DECLARE  @INITABLENAME NVARCHAR(20)")
			strScript.AppendLine("DECLARE  @FINALTABLENAME NVARCHAR(20)")
			strScript.AppendLine("DECLARE @MONTH INT")
			strScript.AppendLine("")
			' Created in the outer batch so the INSERT run through SP_EXECUTESQL can write to it.
			strScript.AppendLine("Create Table #Results(")
			strScript.AppendLine("FolioSeries VarChar(50) Null,")
			strScript.AppendLine("FolioNumber NVarChar(50) NUll,")
			strScript.AppendLine("InvoiceDate DateTime Null,")
			strScript.AppendLine("IsCancelled Bit Null,")
			strScript.AppendLine("ReceptorName Varchar(200) Null,")
			strScript.AppendLine("SubTotal Float Null,")
			strScript.AppendLine("IVA Float Null,")
			strScript.AppendLine("Total Float Null)")
			strScript.AppendLine("")
			strScript.AppendLine("--OBTENEMOS EL NUMERO DEL MES DE LA FECHA INICIAL")
			strScript.AppendLine("SET @MONTH = MONTH(@FECHAINICIAL)")
			' Pads one-digit months, so month 4 gives the suffix '04' and month 10 gives '10'.
			' Each name is 16 characters: 10 for the prefix, 4 for the year and 2 for the month.
			' That fits NVARCHAR(20).
			strScript.AppendLine("IF (@MONTH <= 9)")
			strScript.AppendLine("BEGIN")
			strScript.AppendLine("SET @INITABLENAME = 'EFACT_CFDS' + CAST(YEAR(@FECHAINICIAL) AS NVARCHAR(20)) + '0' + CAST(MONTH(@FECHAINICIAL) AS NVARCHAR(20))")
			strScript.AppendLine("END")
			strScript.AppendLine("ELSE ")
			strScript.AppendLine("BEGIN")
			strScript.AppendLine("SET @INITABLENAME = 'EFACT_CFDS' + CAST(YEAR(@FECHAINICIAL) AS NVARCHAR(20)) + CAST(MONTH(@FECHAINICIAL) AS NVARCHAR(20))")
			strScript.AppendLine("END")
			strScript.AppendLine("")
			strScript.AppendLine("--OBTENEMOS EL NUMERO DEL MES DE LA FECHA FINAL")
			strScript.AppendLine("SET @MONTH = MONTH(@FECHAFINAL)")
			strScript.AppendLine("IF (@MONTH <= 9)")
			strScript.AppendLine("BEGIN")
			strScript.AppendLine("SET @FINALTABLENAME  = 'EFACT_CFDS' + CAST(YEAR(@FECHAFINAL) AS NVARCHAR(20)) + '0'  + CAST(MONTH(@FECHAFINAL) AS NVARCHAR(20))")
			strScript.AppendLine("END")
			strScript.AppendLine("ELSE ")
			strScript.AppendLine("BEGIN")
			strScript.AppendLine("SET @FINALTABLENAME  = 'EFACT_CFDS' + CAST(YEAR(@FECHAFINAL) AS NVARCHAR(20)) + CAST(MONTH(@FECHAFINAL) AS NVARCHAR(20))")
			strScript.AppendLine("END")
			strScript.AppendLine("")
			strScript.AppendLine("DECLARE @TABLENAME NVARCHAR(50), @QUERY NVARCHAR(200)")
			strScript.AppendLine("DECLARE #TABLENAMES CURSOR LOCAL ")
			strScript.AppendLine("FOR")
			strScript.AppendLine("")
			' BETWEEN compares the names as text. Because the prefix is shared and the year-month
			' part has a fixed width, text order follows calendar order, so the range can cross a
			' year end.
			strScript.AppendLine("SELECT TAB_ENC FROM DBMAESTRA LEFT OUTER JOIN DBCONF_BLOQ ON (DBMAESTRA.CVE_BLOQ = DBCONF_BLOQ.CVE_BLOQ)")
			' Only blocks with ESTATUS 'A' are included, so inactive monthly tables are skipped.
			strScript.AppendLine("WHERE DES_BLOQ BETWEEN @INITABLENAME AND @FINALTABLENAME AND DBCONF_BLOQ.ESTATUS = 'A' ")
			strScript.AppendLine("")
			strScript.AppendLine("OPEN #TABLENAMES ")
			strScript.AppendLine("FETCH #TABLENAMES ")
			strScript.AppendLine("INTO @TABLENAME")
			strScript.AppendLine("WHILE @@FETCH_STATUS=0")
			strScript.AppendLine("BEGIN")
			strScript.AppendLine("--COMIENZA EL CURSOR")
			' The fixed text is 145 characters, so a table name of up to 50 characters (the size
			' of @TABLENAME) still fits in the 200-character @QUERY.
			strScript.AppendLine("SET @QUERY =	'INSERT INTO #RESULTS SELECT ' +")
			strScript.AppendLine("'FolioSeries, FolioNumber, ' +")
			strScript.AppendLine("'InvoiceDate, IsCancelled, ' +")
			strScript.AppendLine("'ReceptorName, SubTotal, ' +")
			strScript.AppendLine("'IVA, Total ' +")
			' Leaves out series 'C'. Rows with a NULL series are also left out, because <> is not
			' true for NULL.
			strScript.AppendLine("'FROM '+ @TABLENAME + ' WHERE FOLIOSERIES <> ''C'''")
			strScript.AppendLine("")
			strScript.AppendLine("EXECUTE SP_EXECUTESQL @QUERY")
			strScript.AppendLine("")
			strScript.AppendLine("FETCH #TABLENAMES ")
			strScript.AppendLine("INTO @TABLENAME ")
			strScript.AppendLine("END")
			strScript.AppendLine("CLOSE #TABLENAMES")
			strScript.AppendLine("DEALLOCATE #TABLENAMES")
			strScript.AppendLine("")
			' Sorting by series and then by date lists each series' invoices in time order,
			' whichever table they came from.
			strScript.AppendLine("SELECT * FROM #RESULTS ORDER BY FOLIOSERIES, INVOICEDATE")
			strScript.AppendLine("DROP TABLE #RESULTS")
			strScript.AppendLine("")


			Return strScript.ToString
		End Function


		'================================================================================
		' Se crea el store que devuleve el CFD y sus elementos hijo (detalle de producto)
		'================================================================================
		Public Function VerifyGetCFDIProcedure() As Boolean
			' Creates or updates SP_GETCFDI from the resource script and returns True on success.
			' Any failure is rethrown, so False is never returned.
			Dim strObjectName As String = "SP_GETCFDI"
			Dim strScript As String = ""
			Dim strChangeType As String

			Try

				If SqlHelper.StoreProcedureExists(strObjectName) Then
					strChangeType = "ALTER PROCEDURE"
				Else
					strChangeType = "CREATE PROCEDURE"
				End If

				' String.Replace is case-sensitive and replaces every occurrence. The resource
				' must spell "CREATE PROCEDURE" exactly this way for ALTER to be used when the
				' procedure exists.
				strScript = My.Resources.SP_GETCFDI.Replace("CREATE PROCEDURE", strChangeType)

				SqlHelper.ExecuteNonQuery(strScript, CONFIG.SystemConnectionString)

				Return True

			Catch ex As Exception
				Dim message As String
				' The new exception carries only the prefixed message; the original exception is
				' not attached as the inner exception.
				message = String.Format("CLS_BasicReportDAO.VerifyGetCFDIProcedure: {0}", ex.Message)
				Console.WriteLine(message)
				Throw New Exception(message)
			End Try

		End Function

		'================================================================================
		' Se crea el store que devuleve el CFD y sus elementos hijo (detalle de producto)
		'================================================================================
		Public Function VerifyGetCFDIRecibidoProcedure() As Boolean
			' Follows the same create-or-alter steps as VerifyGetCFDIProcedure, using the
			' SP_GETCFDIRECIBIDO resource.
			Dim strObjectName As String = "SP_GETCFDIRECIBIDO"
			Dim strScript As String = ""
			Dim strChangeType As String

			Try

				If SqlHelper.StoreProcedureExists(strObjectName) Then
					strChangeType = "ALTER PROCEDURE"
				Else
					strChangeType = "CREATE PROCEDURE"
				End If

				strScript = My.Resources.SP_GETCFDIRECIBIDO.Replace("CREATE PROCEDURE", strChangeType)

				SqlHelper.ExecuteNonQuery(strScript, CONFIG.SystemConnectionString)

				Return True

			Catch ex As Exception
				Dim message As String
				message = String.Format("CLS_BasicReportDAO.VerifyGetCFDIRecibidoProcedure: {0}", ex.Message)
				Console.WriteLine(message)
				Throw New Exception(message)
			End Try

		End Function

		Public Shared Sub VerifiySPGetResultFile()
			Try
				' Installs SP_Fctrk_GetResultFile after writing real table names into its text.
				' The procedure cannot take table names as parameters, so the names are fixed when
				' it is created.
				Dim strObjectName As String = "SP_Fctrk_GetResultFile"
				Dim strScript As String
				Dim strChangeType As String

				If SqlHelper.StoreProcedureExists(strObjectName) Then
					strChangeType = "ALTER PROCEDURE"
				Else
					strChangeType = "CREATE PROCEDURE"
				End If

				' Both names are looked up before the script is built. If the configured tables
				' change, this method must run again to rebuild the procedure.
				Dim strHeaderTableName As String = GetHeaderTableNameConcentrador("eFact_ReceivedCFD", CONFIG.SystemConnectionString)
				Dim strCertificadoEnc As String = MOD_Funciones.GetHeaderTableNameConcentrador(CLS_CertificadoDAO.BookName, CONFIG.SystemConnectionString)

				strScript = My.Resources.SP_Fctrk_GetResultFile.Replace("CREATE PROCEDURE", strChangeType)

				' Placeholders are replaced by plain text substitution, so every occurrence of
				' each token in the resource is replaced.
				strScript = strScript.Replace("@COMPROBANTEENC", strHeaderTableName)
				strScript = strScript.Replace("@CERTIFICADOENC", strCertificadoEnc)

				SqlHelper.ExecuteNonQuery(strScript, CONFIG.SystemConnectionString)

			Catch ex As Exception
				Dim message As String
				message = String.Format("CLS_BasicReportDAO.VerifiySPGetResultFile: {0}", ex.Message)
				Console.WriteLine(message)
				Throw New Exception(message)
			End Try
		End Sub

		Public Shared Sub VerifiySPGetImportResult()
			Try
				' Follows the same steps as VerifiySPGetResultFile, with the
				' SP_Fctrk_GetImportResult resource and the same two table-name substitutions.
				Dim strObjectName As String = "SP_Fctrk_GetImportResult"
				Dim strScript As String
				Dim strChangeType As String

				If SqlHelper.StoreProcedureExists(strObjectName) Then
					strChangeType = "ALTER PROCEDURE"
				Else
					strChangeType = "CREATE PROCEDURE"
				End If

				Dim strHeaderTableName As String = GetHeaderTableNameConcentrador("eFact_ReceivedCFD", CONFIG.SystemConnectionString)
				Dim strCertificadoEnc As String = MOD_Funciones.GetHeaderTableNameConcentrador(CLS_CertificadoDAO.BookName, CONFIG.SystemConnectionString)

				strScript = My.Resources.SP_Fctrk_GetImportResult.Replace("CREATE PROCEDURE", strChangeType)

				strScript = strScript.Replace("@COMPROBANTEENC", strHeaderTableName)
				strScript = strScript.Replace("@CERTIFICADOENC", strCertificadoEnc)

				SqlHelper.ExecuteNonQuery(strScript, CONFIG.SystemConnectionString)

			Catch ex As Exception
				Dim message As String
				message = String.Format("CLS_BasicReportDAO.VerifiySPGetImportResult: {0}", ex.Message)
				Console.WriteLine(message)
				Throw New Exception(message)
			End Try
		End Sub

	End Class

End Namespace
