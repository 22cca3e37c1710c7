CREATE PROCEDURE SP_RPT_FACTURAS_PAGO
	@AN_ACT nvarchar(10),
	@MES nvarchar(10)
AS
BEGIN
	SET NOCOUNT ON
	-- The invoices paid in the month: each related document (PagosR) with the payment that pays it (PagosP).
	SELECT r.IdDocumento, r.Serie, r.Folio, r.MonedaDR, r.MetodoDePagoDR, r.NumParcialidad, r.ImpSaldoAnt, r.ImpPagado, r.ImpSaldoInsoluto, p.NUM_DOC AS Pago, p.FechaPago, p.RFC, p.FormaDePagoP, p.MonedaP, p.TipoCambioP, p.Monto, p.NumOperacion, p.NoDeControl
	FROM PagosR r INNER JOIN PagosP p ON p.OperacionID = r.OperacionID AND p.NUM_DOC > 0
	WHERE r.NUM_DOC > 0 AND YEAR(p.FechaPago) = CAST(@AN_ACT AS int) AND MONTH(p.FechaPago) = CAST(@MES AS int)
	ORDER BY p.FechaPago, p.NUM_DOC
END
