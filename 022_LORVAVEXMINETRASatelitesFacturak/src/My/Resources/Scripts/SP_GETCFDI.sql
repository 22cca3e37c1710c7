CREATE PROCEDURE SP_GETCFDI
	@UUID nvarchar(100)
AS
BEGIN
	SET NOCOUNT ON
	-- The issued CFD stamped with @UUID (its row of the monthly book eFact_CfdsYYYYMM) and the detail rows (products)
	-- of the operation it was issued from.
	create table #Libros (Orden int IDENTITY(1,1), Tabla nvarchar(100))
	INSERT INTO #Libros (Tabla) SELECT m.TAB_ENC FROM dbCONF_BLOQ b INNER JOIN dbMAESTRA m ON b.CVE_BLOQ = m.CVE_BLOQ WHERE b.ESTATUS = 'A' AND b.DES_BLOQ LIKE 'eFact_Cfds%'
	DECLARE @Orden int, @Total int, @Tabla nvarchar(100), @Sql nvarchar(max), @BookId int, @OperationId int, @Det nvarchar(100)
	SELECT @Orden = 1, @Total = COUNT(*) FROM #Libros
	WHILE @Orden <= @Total AND @BookId IS NULL
	BEGIN
		SELECT @Tabla = Tabla FROM #Libros WHERE Orden = @Orden
		SET @Sql = 'select @b = OperationBookId, @o = OperationId from ' + @Tabla + ' where NUM_DOC > 0 and UUID = @u'
		EXEC sp_executesql @Sql, N'@u nvarchar(100), @b int OUTPUT, @o int OUTPUT', @u = @UUID, @b = @BookId OUTPUT, @o = @OperationId OUTPUT
		IF @BookId IS NULL SET @Orden = @Orden + 1
	END
	IF @BookId IS NULL SET @Tabla = (SELECT TOP 1 Tabla FROM #Libros)
	SET @Sql = 'select * from ' + @Tabla + ' where NUM_DOC > 0 and UUID = @u'
	EXEC sp_executesql @Sql, N'@u nvarchar(100)', @u = @UUID
	SELECT @Det = m.TAB_DET FROM dbMAESTRA m WHERE m.CVE_BLOQ = @BookId
	IF @Det IS NOT NULL
	BEGIN
		SET @Sql = 'select * from ' + @Det + ' where NUM_DOC = @o order by NUM_DOC'
		EXEC sp_executesql @Sql, N'@o int', @o = @OperationId
	END
END
