<CREATEALTER> PROCEDURE usp_CartaPorteMercanciasAConceptos
	@OperacionBookId int,
	@OperacionId int
AS
BEGIN
	SET NOCOUNT ON
	-- The goods of the operation's waybill become detail rows of the operation, when it has none yet (the goods' book has
	-- no IsConcepto mark: every good): description, quantity, unit and product key of each. Returns how many were added.
	DECLARE @CartaPorteId int, @Enc nvarchar(100), @Mercancias nvarchar(100), @Det nvarchar(100), @Sql nvarchar(max), @Existentes int, @Agregados int
	SELECT @Enc = m.TAB_ENC FROM dbCONF_BLOQ b INNER JOIN dbMAESTRA m ON b.CVE_BLOQ = m.CVE_BLOQ WHERE b.DES_BLOQ = 'ComplementoCartaPorte'
	SET @Sql = 'select @Id = isnull(max(NUM_DOC), 0) from ' + @Enc + ' where NUM_DOC > 0 and OperacionBookId = @BookId and OperacionId = @OpId'
	EXEC sp_executesql @Sql, N'@Id int output, @BookId int, @OpId int', @Id = @CartaPorteId OUTPUT, @BookId = @OperacionBookId, @OpId = @OperacionId
	SELECT @Mercancias = m.TAB_ENC FROM dbCONF_BLOQ b INNER JOIN dbMAESTRA m ON b.CVE_BLOQ = m.CVE_BLOQ WHERE b.DES_BLOQ = 'CartaPorteMercancia'
	SELECT @Det = TAB_DET FROM dbMAESTRA WHERE CVE_BLOQ = @OperacionBookId
	SET @Sql = 'select @n = count(*) from ' + @Det + ' where NUM_DOC = @o'
	EXEC sp_executesql @Sql, N'@n int output, @o int', @n = @Existentes OUTPUT, @o = @OperacionId
	SET @Agregados = 0
	IF @Existentes = 0
	BEGIN
		SET @Sql = 'insert into ' + @Det + ' (NUM_DOC, RENGLON, Descripcion, Cantidad, ClaveUnidad, ClaveProdServ) ' +
			'select @o, NUM_DOC, Descripcion, Cantidad, ClaveUnidad, BienesTransportados from ' + @Mercancias +
			' where NUM_DOC > 0 and CartaPorteId = @c order by NUM_DOC'
		EXEC sp_executesql @Sql, N'@o int, @c int', @o = @OperacionId, @c = @CartaPorteId
		SET @Agregados = @@ROWCOUNT
	END
	SELECT @Agregados
END
