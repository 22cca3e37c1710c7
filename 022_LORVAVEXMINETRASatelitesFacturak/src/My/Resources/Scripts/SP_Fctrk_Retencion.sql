CREATE PROCEDURE SP_Fctrk_Retencion
	@DOC int
AS
BEGIN
	SET NOCOUNT ON
	-- The printed retention @DOC: its row of the retentions' book (the book whose id the setup puts in place of 200) with
	-- the issuing company (ECOMPANIAENC, the company book's header table).
	DECLARE @Enc nvarchar(100), @Sql nvarchar(max)
	SELECT @Enc = TAB_ENC FROM dbMAESTRA WHERE CVE_BLOQ = 200
	SET @Sql = 'select r.*, c.* from ' + @Enc + ' r cross join (select top 1 * from ECOMPANIAENC where NUM_DOC > 0 order by NUM_DOC) c where r.NUM_DOC = @d'
	EXEC sp_executesql @Sql, N'@d int', @d = @DOC
END
