<CREATEALTER> PROCEDURE USP_CP_FK_QrCode
	@OPERACIONBOOKID int,
	@OPERACIONID int
AS
BEGIN
	SET NOCOUNT ON
	-- The Carta Porte verification QR code of the operation's issued CFD (book CP_QRCode).
	DECLARE @Orden int, @Total int, @Tabla nvarchar(100), @Sql nvarchar(max), @Id int
	create table #Libros (Orden int IDENTITY(1,1), Tabla nvarchar(100))
	INSERT INTO #Libros (Tabla) SELECT m.TAB_ENC FROM dbCONF_BLOQ b INNER JOIN dbMAESTRA m ON b.CVE_BLOQ = m.CVE_BLOQ WHERE b.ESTATUS = 'A' AND b.DES_BLOQ LIKE 'eFact_Cfds%'
	SELECT @Orden = 1, @Total = COUNT(*) FROM #Libros
	WHILE @Orden <= @Total AND @Id IS NULL
	BEGIN
		SELECT @Tabla = Tabla FROM #Libros WHERE Orden = @Orden
		SET @Sql = 'select @i = max(NUM_DOC) from ' + @Tabla + ' where NUM_DOC > 0 and OperationBookId = @b and OperationId = @o'
		EXEC sp_executesql @Sql, N'@b int, @o int, @i int OUTPUT', @b = @OPERACIONBOOKID, @o = @OPERACIONID, @i = @Id OUTPUT
		IF @Id IS NULL SET @Orden = @Orden + 1
	END
	IF @Id IS NULL SET @Tabla = (SELECT TOP 1 Tabla FROM #Libros)
	SELECT @Tabla = m.TAB_ENC FROM dbCONF_BLOQ b INNER JOIN dbMAESTRA m ON b.CVE_BLOQ = m.CVE_BLOQ WHERE b.DES_BLOQ = 'CP_QRCode'
	SET @Sql = 'select * from ' + @Tabla + ' where NUM_DOC > 0 and ComprobanteId = @i order by NUM_DOC'
	EXEC sp_executesql @Sql, N'@i int', @i = @Id
END
