<CREATEALTER> PROCEDURE USP_CP_FK_Conceptos
	@OPERACIONBOOKID int,
	@OPERACIONID int
AS
BEGIN
	SET NOCOUNT ON
	-- The printed voucher's concepts: the detail rows of the operation (its book's detail table).
	DECLARE @Det nvarchar(100), @Sql nvarchar(max)
	SELECT @Det = TAB_DET FROM dbMAESTRA WHERE CVE_BLOQ = @OPERACIONBOOKID
	SET @Sql = 'select * from ' + @Det + ' where NUM_DOC = @o order by RENGLON'
	EXEC sp_executesql @Sql, N'@o int', @o = @OPERACIONID
END
