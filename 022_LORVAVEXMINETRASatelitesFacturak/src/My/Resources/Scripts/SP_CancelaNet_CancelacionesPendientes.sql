CREATE PROCEDURE SP_CancelaNet_CancelacionesPendientes
	@TIPO int,
	@ONLYINPROCESS int,
	@UUIDS nvarchar(max)
AS
BEGIN
	SET NOCOUNT ON
	-- The cancellation requests (book eFactCancelacion) of type @TIPO that are not finished: with @ONLYINPROCESS = 1 only
	-- those in process (EstatusCancelacion 6), else every one not cancelled yet (Ninguno 0, En proceso 6, Solicitud
	-- rechazada 7); with @UUIDS (a comma-separated list) only those UUIDs.
	DECLARE @Enc nvarchar(100), @Sql nvarchar(max)
	SELECT @Enc = m.TAB_ENC FROM dbCONF_BLOQ b INNER JOIN dbMAESTRA m ON b.CVE_BLOQ = m.CVE_BLOQ WHERE b.ESTATUS = 'A' AND b.DES_BLOQ = 'eFactCancelacion'
	SET @Sql = 'select * from ' + @Enc + ' where NUM_DOC > 0 and Tipo = @t' +
		' and (ISNULL(EstatusCancelacion, 0) = 6 or (@p <> 1 and ISNULL(EstatusCancelacion, 0) in (0, 7)))' +
		' and (ISNULL(@u, '''') = '''' or CHARINDEX('','' + UUID + '','', '','' + REPLACE(@u, '' '', '''') + '','') > 0)' +
		' order by FechaSolicitud, NUM_DOC'
	EXEC sp_executesql @Sql, N'@t int, @p int, @u nvarchar(max)', @t = @TIPO, @p = @ONLYINPROCESS, @u = @UUIDS
END
