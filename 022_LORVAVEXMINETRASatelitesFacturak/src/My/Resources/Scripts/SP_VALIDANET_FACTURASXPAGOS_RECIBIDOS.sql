CREATE PROCEDURE SP_VALIDANET_FACTURAS_PAGOS_RECIBIDOS
	@AN_ACT nvarchar(10),
	@MES nvarchar(10)
AS
BEGIN
	SET NOCOUNT ON
	-- The received invoices paid in the month: each document (PagosR) of a received payment (PagosP of a PreRECPAG operation) with the received CFD it names (PreRECFACT).
	SELECT r.IdDocumento, r.Serie, r.Folio, r.MonedaDR, r.MetodoDePagoDR, r.NumParcialidad, r.ImpSaldoAnt, r.ImpPagado, r.ImpSaldoInsoluto, p.NUM_DOC AS Pago, p.FechaPago, p.RFC, p.FormaDePagoP, p.MonedaP, p.TipoCambioP, p.Monto, p.NumOperacion, p.NoDeControl, f.EmisorRFC, f.EmisorName, f.Total
	FROM PagosR r INNER JOIN PagosP p ON p.OperacionID = r.OperacionID AND p.NUM_DOC > 0 INNER JOIN PreRECPAG o ON o.NUM_DOC = p.OperacionID LEFT OUTER JOIN PreRECFACT f ON f.UUID = r.IdDocumento AND f.NUM_DOC > 0
	WHERE r.NUM_DOC > 0 AND YEAR(p.FechaPago) = CAST(@AN_ACT AS int) AND MONTH(p.FechaPago) = CAST(@MES AS int)
	ORDER BY p.FechaPago, p.NUM_DOC
END
