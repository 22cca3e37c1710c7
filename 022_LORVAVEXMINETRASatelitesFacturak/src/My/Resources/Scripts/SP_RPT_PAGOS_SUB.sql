CREATE PROCEDURE SP_RPT_PAGOS_SUB
	@AN_ACT nvarchar(10),
	@MES nvarchar(10)
AS
BEGIN
	SET NOCOUNT ON
	-- The payments issued in the month (PagosP, the payment book) with the documents each one pays (PagosR).
	SELECT p.NUM_DOC AS Pago, p.FechaPago, p.RFC, p.FormaDePagoP, p.MonedaP, p.TipoCambioP, p.Monto, p.NumOperacion, p.NoDeControl, r.IdDocumento, r.Serie, r.Folio, r.MonedaDR, r.MetodoDePagoDR, r.NumParcialidad, r.ImpSaldoAnt, r.ImpPagado, r.ImpSaldoInsoluto
	FROM PagosP p LEFT OUTER JOIN PagosR r ON r.OperacionID = p.OperacionID AND r.NUM_DOC > 0
	WHERE p.NUM_DOC > 0 AND YEAR(p.FechaPago) = CAST(@AN_ACT AS int) AND MONTH(p.FechaPago) = CAST(@MES AS int)
	ORDER BY p.FechaPago, p.NUM_DOC
END
