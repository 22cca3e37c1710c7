CREATE PROCEDURE SP_PagosFacturak
	@NUM_DOC int
AS
BEGIN
	SET NOCOUNT ON
	-- The printed payment @NUM_DOC (PagosP) with the documents it pays (PagosR).
	SELECT p.NUM_DOC AS Pago, p.FechaPago, p.RFC, p.FormaDePagoP, p.MonedaP, p.TipoCambioP, p.Monto, p.NumOperacion, p.NoDeControl, r.IdDocumento, r.Serie, r.Folio, r.MonedaDR, r.MetodoDePagoDR, r.NumParcialidad, r.ImpSaldoAnt, r.ImpPagado, r.ImpSaldoInsoluto
	FROM PagosP p LEFT OUTER JOIN PagosR r ON r.OperacionID = p.OperacionID AND r.NUM_DOC > 0
	WHERE p.NUM_DOC = @NUM_DOC
	ORDER BY p.FechaPago, p.NUM_DOC
END
