CREATE PROCEDURE SP_Fctrk_GetResultFile
	@RFCEMISOR nvarchar(50),
	@UUID nvarchar(100),
	@CERTIFICADO nvarchar(100),
	@SUBTOTAL decimal(18,6),
	@IVA decimal(18,6)
AS
BEGIN
	SET NOCOUNT ON
	-- The validation receipt of a received CFD: its stored row (@COMPROBANTEENC, the received CFDs' header table), each
	-- given value checked against it, and whether its certificate is one of the company's (@CERTIFICADOENC).
	SELECT r.EmisorRFC, r.EmisorName, r.UUID, r.FolioSeries, r.FolioNumber, r.InvoiceDate, r.CertificateSerialNumber, r.SubTotal, r.IVA, r.Total,
		CASE WHEN r.EmisorRFC = @RFCEMISOR THEN 1 ELSE 0 END AS RfcValido,
		CASE WHEN r.CertificateSerialNumber = @CERTIFICADO THEN 1 ELSE 0 END AS CertificadoValido,
		CASE WHEN r.SubTotal = @SUBTOTAL THEN 1 ELSE 0 END AS SubTotalValido,
		CASE WHEN r.IVA = @IVA THEN 1 ELSE 0 END AS IvaValido,
		(SELECT COUNT(*) FROM @CERTIFICADOENC c WHERE c.NUM_DOC > 0 AND c.SerialNumber = @CERTIFICADO) AS CertificadoPropio
	FROM @COMPROBANTEENC r
	WHERE r.NUM_DOC > 0 AND r.UUID = @UUID
END
