<CREATEALTER> PROCEDURE usp_RPT_CP_Retenciones
	@OPERACIONBOOKID int,
	@OPERACIONID int
AS
BEGIN
	SET NOCOUNT ON
	-- The withholdings of the printed voucher: the operation's detail rows that withhold a tax.
	DECLARE @Det nvarchar(100), @Sql nvarchar(max)
	SELECT @Det = TAB_DET FROM dbMAESTRA WHERE CVE_BLOQ = @OPERACIONBOOKID
	SET @Sql = 'select RENGLON, IVARetPorcentajeDET, IVARetImporteDET, IsrRetPorcentajeDET, IsrRetImporteDET from ' + @Det +
		' where NUM_DOC = @o and (isnull(IVARetImporteDET, 0) <> 0 or isnull(IsrRetImporteDET, 0) <> 0) order by RENGLON'
	EXEC sp_executesql @Sql, N'@o int', @o = @OPERACIONID
END
