CREATE PROCEDURE SP_RPT_PAGOS_SUB2
	@FHAINI datetime,
	@FHAFIN datetime
AS
BEGIN
	SET NOCOUNT ON
	-- The payments issued from @FHAINI to @FHAFIN (PagosP) with the documents each one pays (PagosR).
	SELECT p.NUM_DOC AS Pago, p.FechaPago, p.RFC, p.FormaDePagoP, p.MonedaP, p.TipoCambioP, p.Monto, p.NumOperacion, p.NoDeControl, r.IdDocumento, r.Serie, r.Folio, r.MonedaDR, r.MetodoDePagoDR, r.NumParcialidad, r.ImpSaldoAnt, r.ImpPagado, r.ImpSaldoInsoluto
	FROM PagosP p LEFT OUTER JOIN PagosR r ON r.OperacionID = p.OperacionID AND r.NUM_DOC > 0
	WHERE p.NUM_DOC > 0 AND p.FechaPago >= @FHAINI AND p.FechaPago < DATEADD(day, 1, @FHAFIN)
	ORDER BY p.FechaPago, p.NUM_DOC
END
