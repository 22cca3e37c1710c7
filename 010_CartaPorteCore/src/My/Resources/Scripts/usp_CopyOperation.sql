CREATE PROCEDURE usp_CopyOperation
	@OperacionBookId int,
	@OperacionId int,
	@Usr nvarchar(100)
AS
BEGIN
	SET NOCOUNT ON
	-- A new pre-invoice from the operation behind an issued voucher (CLS_ComprobanteCartaPorte_BAL.CopyAndCreateOperationFromCartaPorte):
	-- the operation's header and detail rows copied as the next document of its book under @Usr, with what belongs to the
	-- issued voucher (its voucher, UUID, stamp, payment and cancellation) left empty; the detail rows take keys of their own.
	-- One row: the new document's NUM_DOC.
	DECLARE @Enc nvarchar(100), @Det nvarchar(100), @Nuevo int, @CveEnc int, @Columnas nvarchar(max), @Columna nvarchar(200), @Valor nvarchar(100), @Orden int, @Total int, @Sql nvarchar(max)
	SELECT @Enc = TAB_ENC, @Det = TAB_DET FROM dbMAESTRA WHERE CVE_BLOQ = @OperacionBookId
	SET @Sql = 'select @N = isnull(max(NUM_DOC), 0) + 1 from ' + @Enc
	EXEC sp_executesql @Sql, N'@N int output', @N = @Nuevo OUTPUT

	create table #Columnas (Orden int, Nombre nvarchar(200))
	INSERT INTO #Columnas (Orden, Nombre) SELECT ORDINAL_POSITION, COLUMN_NAME FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = @Enc AND COLUMN_NAME NOT IN ('CVE_ENC', 'NUM_DOC', 'USUARIO', 'FECHA')
	SET @Columnas = ''
	SELECT @Orden = min(Orden), @Total = max(Orden) FROM #Columnas
	WHILE @Orden <= @Total
	BEGIN
		SET @Columna = NULL
		SELECT @Columna = Nombre FROM #Columnas WHERE Orden = @Orden
		IF @Columna IS NOT NULL SET @Columnas = @Columnas + ', [' + @Columna + ']'
		SET @Orden = @Orden + 1
	END
	SET @Sql = 'insert into ' + @Enc + ' (NUM_DOC, USUARIO, FECHA' + @Columnas + ') select @N, @U, getdate()' + @Columnas + ' from ' + @Enc + ' where NUM_DOC = @Id'
	EXEC sp_executesql @Sql, N'@N int, @U nvarchar(100), @Id int', @N = @Nuevo, @U = @Usr, @Id = @OperacionId

	create table #Limpiar (Orden int, Nombre nvarchar(200), Valor nvarchar(100))
	INSERT INTO #Limpiar VALUES (1, 'ComprobanteBookId', '0')
	INSERT INTO #Limpiar VALUES (2, 'ComprobanteId', '0')
	INSERT INTO #Limpiar VALUES (3, 'IsGenerated', '0')
	INSERT INTO #Limpiar VALUES (4, 'UUID', 'NULL')
	INSERT INTO #Limpiar VALUES (5, 'FechaTimbrado', 'NULL')
	INSERT INTO #Limpiar VALUES (6, 'IsPaid', '0')
	INSERT INTO #Limpiar VALUES (7, 'PaidOn', 'NULL')
	INSERT INTO #Limpiar VALUES (8, 'IsCancelled', '0')
	INSERT INTO #Limpiar VALUES (9, 'CancelledOn', 'NULL')
	INSERT INTO #Limpiar VALUES (10, 'IsCancelledonSAT', '0')
	INSERT INTO #Limpiar VALUES (11, 'CancelledOnSAT', 'NULL')
	INSERT INTO #Limpiar VALUES (12, 'PDFFile', 'NULL')
	INSERT INTO #Limpiar VALUES (13, 'cxcFolioPoliza', 'NULL')
	INSERT INTO #Limpiar VALUES (14, 'cxcFolioPolizaCanc', 'NULL')
	SET @Orden = 1
	WHILE @Orden <= 14
	BEGIN
		SELECT @Columna = l.Nombre, @Valor = l.Valor FROM #Limpiar l WHERE l.Orden = @Orden
		IF EXISTS (SELECT 1 FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = @Enc AND COLUMN_NAME = @Columna)
		BEGIN
			SET @Sql = 'update ' + @Enc + ' set [' + @Columna + '] = ' + @Valor + ' where NUM_DOC = @N'
			EXEC sp_executesql @Sql, N'@N int', @N = @Nuevo
		END
		SET @Orden = @Orden + 1
	END

	IF ISNULL(@Det, '') <> ''
	BEGIN
		SET @Sql = 'select @C = max(CVE_ENC) from ' + @Enc + ' where NUM_DOC = @N'
		EXEC sp_executesql @Sql, N'@C int output, @N int', @C = @CveEnc OUTPUT, @N = @Nuevo
		DELETE FROM #Columnas
		INSERT INTO #Columnas (Orden, Nombre) SELECT ORDINAL_POSITION, COLUMN_NAME FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = @Det AND COLUMN_NAME NOT IN ('CVE_DET', 'idDet', 'CVE_ENC', 'NUM_DOC')
		SET @Columnas = ''
		SELECT @Orden = min(Orden), @Total = max(Orden) FROM #Columnas
		WHILE @Orden <= @Total
		BEGIN
			SET @Columna = NULL
			SELECT @Columna = Nombre FROM #Columnas WHERE Orden = @Orden
			IF @Columna IS NOT NULL SET @Columnas = @Columnas + ', [' + @Columna + ']'
			SET @Orden = @Orden + 1
		END
		SET @Sql = 'insert into ' + @Det + ' (CVE_ENC, NUM_DOC' + @Columnas + ') select @C, @N' + @Columnas + ' from ' + @Det + ' where NUM_DOC = @Id'
		EXEC sp_executesql @Sql, N'@C int, @N int, @Id int', @C = @CveEnc, @N = @Nuevo, @Id = @OperacionId
	END

	UPDATE dbCONF_BLOQ SET FOL_ACT = @Nuevo + 1 WHERE CVE_BLOQ = @OperacionBookId AND (FOL_ACT IS NULL OR FOL_ACT <= @Nuevo)
	SELECT @Nuevo AS NUM_DOC
END
