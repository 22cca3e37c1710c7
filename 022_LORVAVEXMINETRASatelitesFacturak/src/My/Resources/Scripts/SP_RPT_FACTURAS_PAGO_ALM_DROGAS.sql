CREATE PROCEDURE SP_RPT_FACTURAS_PAGO_ALM_DROGAS
	@FHAINI datetime,
	@FHAFIN datetime
AS
BEGIN
	SET NOCOUNT ON
	-- The invoices paid from @FHAINI to @FHAFIN: each related document (PagosR) with the payment that pays it (PagosP).
	SELECT r.IdDocumento, r.Serie, r.Folio, r.MonedaDR, r.MetodoDePagoDR, r.NumParcialidad, r.ImpSaldoAnt, r.ImpPagado, r.ImpSaldoInsoluto, p.NUM_DOC AS Pago, p.FechaPago, p.RFC, p.FormaDePagoP, p.MonedaP, p.TipoCambioP, p.Monto, p.NumOperacion, p.NoDeControl
	FROM PagosR r INNER JOIN PagosP p ON p.OperacionID = r.OperacionID AND p.NUM_DOC > 0
	WHERE r.NUM_DOC > 0 AND p.FechaPago >= @FHAINI AND p.FechaPago < DATEADD(day, 1, @FHAFIN)
	ORDER BY p.FechaPago, p.NUM_DOC
END
