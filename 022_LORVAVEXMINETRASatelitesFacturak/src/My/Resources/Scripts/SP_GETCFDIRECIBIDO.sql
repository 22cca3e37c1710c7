CREATE PROCEDURE SP_GETCFDIRECIBIDO
	@UUID nvarchar(100)
AS
BEGIN
	SET NOCOUNT ON
	-- The received CFD with @UUID (its row of the book eFact_ReceivedCFD) and the detail rows of its book.
	DECLARE @Enc nvarchar(100), @Det nvarchar(100), @Sql nvarchar(max)
	SELECT @Enc = m.TAB_ENC, @Det = m.TAB_DET FROM dbCONF_BLOQ b INNER JOIN dbMAESTRA m ON b.CVE_BLOQ = m.CVE_BLOQ WHERE b.ESTATUS = 'A' AND b.DES_BLOQ = 'eFact_ReceivedCFD'
	SET @Sql = 'select * from ' + @Enc + ' where NUM_DOC > 0 and UUID = @u'
	EXEC sp_executesql @Sql, N'@u nvarchar(100)', @u = @UUID
	IF @Det IS NOT NULL
	BEGIN
		SET @Sql = 'select d.* from ' + @Det + ' d inner join ' + @Enc + ' h on d.NUM_DOC = h.NUM_DOC where h.NUM_DOC > 0 and h.UUID = @u order by d.NUM_DOC'
		EXEC sp_executesql @Sql, N'@u nvarchar(100)', @u = @UUID
	END
END
