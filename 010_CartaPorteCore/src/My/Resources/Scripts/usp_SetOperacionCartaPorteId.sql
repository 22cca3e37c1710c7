<CREATEALTER> PROCEDURE usp_SetOperacionCartaPorteId
	@OperacionBookId int,
	@OperacionId int
AS
BEGIN
	SET NOCOUNT ON
	-- Before the voucher is built, the parts captured on the operation take the id of the operation's waybill (its latest),
	-- so that usp_GetOperacionCartaPorte finds them.
	DECLARE @CartaPorteId int, @Enc nvarchar(100), @Sql nvarchar(max), @Orden int
	SELECT @Enc = m.TAB_ENC FROM dbCONF_BLOQ b INNER JOIN dbMAESTRA m ON b.CVE_BLOQ = m.CVE_BLOQ WHERE b.DES_BLOQ = 'ComplementoCartaPorte'
	SET @Sql = 'select @Id = isnull(max(NUM_DOC), 0) from ' + @Enc + ' where NUM_DOC > 0 and OperacionBookId = @BookId and OperacionId = @OpId'
	EXEC sp_executesql @Sql, N'@Id int output, @BookId int, @OpId int', @Id = @CartaPorteId OUTPUT, @BookId = @OperacionBookId, @OpId = @OperacionId
	create table #Libros (Orden int, Libro nvarchar(100))
	INSERT INTO #Libros VALUES (1, 'CartaPorteUbicacion')
	INSERT INTO #Libros VALUES (2, 'CartaPorteMercancia')
	INSERT INTO #Libros VALUES (3, 'CartaPorteAutoTransporteFederal')
	INSERT INTO #Libros VALUES (4, 'CartaPorteTransporteMaritimo')
	INSERT INTO #Libros VALUES (5, 'CartaPorteTransporteAereo')
	INSERT INTO #Libros VALUES (6, 'CartaPorteTransporteFerroviario')
	INSERT INTO #Libros VALUES (7, 'CartaPorteTransporteFerroviarioCarro')
	INSERT INTO #Libros VALUES (8, 'CartaPorteOperador')
	INSERT INTO #Libros VALUES (9, 'CartaPortePropietario')
	INSERT INTO #Libros VALUES (10, 'CartaPorteArrendatario')
	INSERT INTO #Libros VALUES (11, 'CartaPorteNotificado')
	SET @Orden = 1
	WHILE @Orden <= 11 AND @CartaPorteId > 0
	BEGIN
		SET @Enc = NULL
		SELECT @Enc = m.TAB_ENC FROM #Libros l INNER JOIN dbCONF_BLOQ b ON b.DES_BLOQ = l.Libro INNER JOIN dbMAESTRA m ON b.CVE_BLOQ = m.CVE_BLOQ WHERE l.Orden = @Orden
		IF @Enc IS NOT NULL
		BEGIN
			SET @Sql = 'update ' + @Enc + ' set CartaPorteId = @Id where NUM_DOC > 0 and OperacionBookId = @BookId and OperacionId = @OpId'
			EXEC sp_executesql @Sql, N'@Id int, @BookId int, @OpId int', @Id = @CartaPorteId, @BookId = @OperacionBookId, @OpId = @OperacionId
		END
		SET @Orden = @Orden + 1
	END
END
