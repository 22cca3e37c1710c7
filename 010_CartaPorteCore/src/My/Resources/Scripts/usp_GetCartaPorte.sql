CREATE PROCEDURE usp_GetCartaPorte
	@CartaPorteId int
AS
BEGIN
	SET NOCOUNT ON
	-- One result set for each part of the waybill, in the order CLS_EDICartaPorte_DAL names them: the rows of the part's
	-- book (its header, or its detail rows joined to their header) that belong to the waybill.
	create table #Partes (Orden int, Libro nvarchar(100), Detalle int, Filtro nvarchar(400))
	INSERT INTO #Partes VALUES (1, 'ComplementoCartaPorte', 0, 'h.NUM_DOC = @Id')
	INSERT INTO #Partes VALUES (2, 'CartaPorteUbicacion', 0, 'h.CartaPorteId = @Id')
	INSERT INTO #Partes VALUES (3, 'CartaPorteMercancia', 0, 'h.CartaPorteId = @Id')
	INSERT INTO #Partes VALUES (4, 'CartaPorteMercancia', 1, 'h.CartaPorteId = @Id')
	INSERT INTO #Partes VALUES (5, 'CartaPorteAutoTransporteFederal', 0, 'h.CartaPorteId = @Id')
	INSERT INTO #Partes VALUES (6, 'CartaPorteAutoTransporteFederal', 1, 'h.CartaPorteId = @Id')
	INSERT INTO #Partes VALUES (7, 'CartaPorteTransporteMaritimo', 0, 'h.CartaPorteId = @Id')
	INSERT INTO #Partes VALUES (8, 'CartaPorteTransporteMaritimo', 1, 'h.CartaPorteId = @Id')
	INSERT INTO #Partes VALUES (9, 'CartaPorteTransporteAereo', 0, 'h.CartaPorteId = @Id')
	INSERT INTO #Partes VALUES (10, 'CartaPorteTransporteFerroviario', 0, 'h.CartaPorteId = @Id')
	INSERT INTO #Partes VALUES (11, 'CartaPorteTransporteFerroviario', 1, 'h.CartaPorteId = @Id')
	INSERT INTO #Partes VALUES (12, 'CartaPorteTransporteFerroviarioCarro', 0, 'h.CartaPorteId = @Id')
	INSERT INTO #Partes VALUES (13, 'CartaPorteTransporteFerroviarioCarro', 1, 'h.CartaPorteId = @Id')
	INSERT INTO #Partes VALUES (14, 'CartaPorteOperador', 0, 'h.CartaPorteId = @Id')
	INSERT INTO #Partes VALUES (15, 'CartaPortePropietario', 0, 'h.CartaPorteId = @Id')
	INSERT INTO #Partes VALUES (16, 'CartaPorteArrendatario', 0, 'h.CartaPorteId = @Id')
	INSERT INTO #Partes VALUES (17, 'CartaPorteNotificado', 0, 'h.CartaPorteId = @Id')
	INSERT INTO #Partes VALUES (18, 'CartaPorteGuiaIdentificacion', 1, 'h.NUM_DOC in (select GuiasIdentificacionId from <Mercancias> where CartaPorteId = @Id)')
	INSERT INTO #Partes VALUES (19, 'CartaPortePedimento', 1, 'h.NUM_DOC in (select PedimentosId from <Mercancias> where CartaPorteId = @Id)')
	INSERT INTO #Partes VALUES (20, 'CartaPortePropietario', 1, 'h.CartaPorteId = @Id')
	INSERT INTO #Partes VALUES (21, 'CartaPorteArrendatario', 1, 'h.CartaPorteId = @Id')

	DECLARE @Orden int, @Libro nvarchar(100), @Detalle int, @Filtro nvarchar(400), @Enc nvarchar(100), @Det nvarchar(100), @Mercancias nvarchar(100), @Sql nvarchar(max)
	SELECT @Mercancias = m.TAB_ENC FROM dbCONF_BLOQ b INNER JOIN dbMAESTRA m ON b.CVE_BLOQ = m.CVE_BLOQ WHERE b.DES_BLOQ = 'CartaPorteMercancia'
	SET @Orden = 1
	WHILE @Orden <= 21
	BEGIN
		SELECT @Libro = Libro, @Detalle = Detalle, @Filtro = Filtro FROM #Partes WHERE Orden = @Orden
		SELECT @Enc = NULL, @Det = NULL
		SELECT @Enc = m.TAB_ENC, @Det = m.TAB_DET FROM dbCONF_BLOQ b INNER JOIN dbMAESTRA m ON b.CVE_BLOQ = m.CVE_BLOQ WHERE b.DES_BLOQ = @Libro
		SET @Filtro = REPLACE(@Filtro, '<Mercancias>', @Mercancias)
		IF @Detalle = 1
			SET @Sql = 'select d.* from ' + @Det + ' d inner join ' + @Enc + ' h on d.NUM_DOC = h.NUM_DOC where h.NUM_DOC > 0 and ' + @Filtro + ' order by d.NUM_DOC'
		ELSE
			SET @Sql = 'select h.* from ' + @Enc + ' h where h.NUM_DOC > 0 and ' + @Filtro + ' order by h.NUM_DOC'
		EXEC sp_executesql @Sql, N'@Id int', @Id = @CartaPorteId
		SET @Orden = @Orden + 1
	END
END
