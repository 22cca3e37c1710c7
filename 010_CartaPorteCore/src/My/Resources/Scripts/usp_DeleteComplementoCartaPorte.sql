CREATE PROCEDURE usp_DeleteComplementoCartaPorte
	@CartaPorteId int
AS
BEGIN
	SET NOCOUNT ON
	-- Clears a waybill before it is saved again under the same id (CLS_EDICartaPorte_DAL.SaveComplementoCartaPorte):
	-- the rows of its parts, with their detail rows, and its exchange-XML record. The waybill's own row stays, to be updated.
	DECLARE @Enc nvarchar(100), @Det nvarchar(100), @Clave nvarchar(100), @Sql nvarchar(max), @Orden int
	create table #Libros (Orden int, Libro nvarchar(100), Clave nvarchar(100))
	INSERT INTO #Libros VALUES (1, 'CartaPorteUbicacion', 'CartaPorteId')
	INSERT INTO #Libros VALUES (2, 'CartaPorteMercancia', 'CartaPorteId')
	INSERT INTO #Libros VALUES (3, 'CartaPorteAutoTransporteFederal', 'CartaPorteId')
	INSERT INTO #Libros VALUES (4, 'CartaPorteTransporteMaritimo', 'CartaPorteId')
	INSERT INTO #Libros VALUES (5, 'CartaPorteTransporteAereo', 'CartaPorteId')
	INSERT INTO #Libros VALUES (6, 'CartaPorteTransporteFerroviario', 'CartaPorteId')
	INSERT INTO #Libros VALUES (7, 'CartaPorteTransporteFerroviarioCarro', 'CartaPorteId')
	INSERT INTO #Libros VALUES (8, 'CartaPorteOperador', 'CartaPorteId')
	INSERT INTO #Libros VALUES (9, 'CartaPortePropietario', 'CartaPorteId')
	INSERT INTO #Libros VALUES (10, 'CartaPorteArrendatario', 'CartaPorteId')
	INSERT INTO #Libros VALUES (11, 'CartaPorteNotificado', 'CartaPorteId')
	INSERT INTO #Libros VALUES (12, 'EDICartaPorte', 'CartaPorteID')
	SET @Orden = 1
	WHILE @Orden <= 12
	BEGIN
		SELECT @Enc = NULL, @Det = NULL
		SELECT @Enc = m.TAB_ENC, @Det = m.TAB_DET, @Clave = l.Clave FROM #Libros l INNER JOIN dbCONF_BLOQ b ON b.DES_BLOQ = l.Libro INNER JOIN dbMAESTRA m ON b.CVE_BLOQ = m.CVE_BLOQ WHERE l.Orden = @Orden
		IF @Enc IS NOT NULL
		BEGIN
			IF ISNULL(@Det, '') <> ''
			BEGIN
				SET @Sql = 'delete from ' + @Det + ' where NUM_DOC in (select NUM_DOC from ' + @Enc + ' where NUM_DOC > 0 and ' + @Clave + ' = @Id)'
				EXEC sp_executesql @Sql, N'@Id int', @Id = @CartaPorteId
			END
			SET @Sql = 'delete from ' + @Enc + ' where NUM_DOC > 0 and ' + @Clave + ' = @Id'
			EXEC sp_executesql @Sql, N'@Id int', @Id = @CartaPorteId
		END
		SET @Orden = @Orden + 1
	END
END
