<CREATEALTER> PROCEDURE USP_CP_GETCOMPROBANTE
	@OPERACIONBOOKID int,
	@OPERACIONID int
AS
BEGIN
	SET NOCOUNT ON
	-- The issued CFD of the operation: the row the printed voucher shows (USP_CP_FK_Comprobante, made before this one).
	EXEC USP_CP_FK_Comprobante @OPERACIONBOOKID, @OPERACIONID
END
