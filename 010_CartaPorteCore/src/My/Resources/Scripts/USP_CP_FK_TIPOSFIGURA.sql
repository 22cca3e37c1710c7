<CREATEALTER> PROCEDURE USP_CP_FK_TIPOSFIGURA
	@OPERACIONBOOKID int,
	@OPERACIONID int
AS
BEGIN
	SET NOCOUNT ON
	-- The transport figures of the printed voucher's waybill: operators, owners, lessees and notified parties, one result set each.
	DECLARE @CartaPorteId int, @Enc nvarchar(100), @Det nvarchar(100), @Sql nvarchar(max)
	SELECT @Enc = m.TAB_ENC FROM dbCONF_BLOQ b INNER JOIN dbMAESTRA m ON b.CVE_BLOQ = m.CVE_BLOQ WHERE b.DES_BLOQ = 'ComplementoCartaPorte'
	SET @Sql = 'select @Id = isnull(max(NUM_DOC), 0) from ' + @Enc + ' where NUM_DOC > 0 and OperacionBookId = @BookId and OperacionId = @OpId'
	EXEC sp_executesql @Sql, N'@Id int output, @BookId int, @OpId int', @Id = @CartaPorteId OUTPUT, @BookId = @OPERACIONBOOKID, @OpId = @OPERACIONID
	SELECT @Enc = m.TAB_ENC, @Det = m.TAB_DET FROM dbCONF_BLOQ b INNER JOIN dbMAESTRA m ON b.CVE_BLOQ = m.CVE_BLOQ WHERE b.DES_BLOQ = 'CartaPorteOperador'
	SET @Sql = 'select h.* from ' + @Enc + ' h where h.NUM_DOC > 0 and h.CartaPorteId = @Id order by h.NUM_DOC'
	EXEC sp_executesql @Sql, N'@Id int', @Id = @CartaPorteId
	SELECT @Enc = m.TAB_ENC, @Det = m.TAB_DET FROM dbCONF_BLOQ b INNER JOIN dbMAESTRA m ON b.CVE_BLOQ = m.CVE_BLOQ WHERE b.DES_BLOQ = 'CartaPortePropietario'
	SET @Sql = 'select h.* from ' + @Enc + ' h where h.NUM_DOC > 0 and h.CartaPorteId = @Id order by h.NUM_DOC'
	EXEC sp_executesql @Sql, N'@Id int', @Id = @CartaPorteId
	SELECT @Enc = m.TAB_ENC, @Det = m.TAB_DET FROM dbCONF_BLOQ b INNER JOIN dbMAESTRA m ON b.CVE_BLOQ = m.CVE_BLOQ WHERE b.DES_BLOQ = 'CartaPorteArrendatario'
	SET @Sql = 'select h.* from ' + @Enc + ' h where h.NUM_DOC > 0 and h.CartaPorteId = @Id order by h.NUM_DOC'
	EXEC sp_executesql @Sql, N'@Id int', @Id = @CartaPorteId
	SELECT @Enc = m.TAB_ENC, @Det = m.TAB_DET FROM dbCONF_BLOQ b INNER JOIN dbMAESTRA m ON b.CVE_BLOQ = m.CVE_BLOQ WHERE b.DES_BLOQ = 'CartaPorteNotificado'
	SET @Sql = 'select h.* from ' + @Enc + ' h where h.NUM_DOC > 0 and h.CartaPorteId = @Id order by h.NUM_DOC'
	EXEC sp_executesql @Sql, N'@Id int', @Id = @CartaPorteId
END
