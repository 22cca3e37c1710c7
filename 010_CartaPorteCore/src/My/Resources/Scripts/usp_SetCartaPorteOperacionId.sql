CREATE PROCEDURE usp_SetCartaPorteOperacionId
	@OperacionBookId int,
	@OperacionId int,
	@CartaPorteId int
AS
BEGIN
	SET NOCOUNT ON
	-- Links a waybill saved without its operation (EDI import) to the operation: the waybill and each of its parts.
	DECLARE @Libro nvarchar(100), @Enc nvarchar(100), @Sql nvarchar(max), @Orden int
	create table #Libros (Orden int, Libro nvarchar(100), Clave nvarchar(100))
	INSERT INTO #Libros VALUES (1, 'ComplementoCartaPorte', 'NUM_DOC')
	INSERT INTO #Libros VALUES (2, 'CartaPorteUbicacion', 'CartaPorteId')
	INSERT INTO #Libros VALUES (3, 'CartaPorteMercancia', 'CartaPorteId')
	INSERT INTO #Libros VALUES (4, 'CartaPorteAutoTransporteFederal', 'CartaPorteId')
	INSERT INTO #Libros VALUES (5, 'CartaPorteTransporteMaritimo', 'CartaPorteId')
	INSERT INTO #Libros VALUES (6, 'CartaPorteTransporteAereo', 'CartaPorteId')
	INSERT INTO #Libros VALUES (7, 'CartaPorteTransporteFerroviario', 'CartaPorteId')
	INSERT INTO #Libros VALUES (8, 'CartaPorteTransporteFerroviarioCarro', 'CartaPorteId')
	INSERT INTO #Libros VALUES (9, 'CartaPorteOperador', 'CartaPorteId')
	INSERT INTO #Libros VALUES (10, 'CartaPortePropietario', 'CartaPorteId')
	INSERT INTO #Libros VALUES (11, 'CartaPorteArrendatario', 'CartaPorteId')
	INSERT INTO #Libros VALUES (12, 'CartaPorteNotificado', 'CartaPorteId')
	SET @Orden = 1
	WHILE @Orden <= 12
	BEGIN
		SET @Enc = NULL
		SELECT @Enc = m.TAB_ENC, @Sql = l.Clave FROM #Libros l INNER JOIN dbCONF_BLOQ b ON b.DES_BLOQ = l.Libro INNER JOIN dbMAESTRA m ON b.CVE_BLOQ = m.CVE_BLOQ WHERE l.Orden = @Orden
		IF @Enc IS NOT NULL
		BEGIN
			SET @Sql = 'update ' + @Enc + ' set OperacionBookId = @BookId, OperacionId = @OpId where NUM_DOC > 0 and ' + @Sql + ' = @Id'
			EXEC sp_executesql @Sql, N'@BookId int, @OpId int, @Id int', @BookId = @OperacionBookId, @OpId = @OperacionId, @Id = @CartaPorteId
		END
		SET @Orden = @Orden + 1
	END
END
