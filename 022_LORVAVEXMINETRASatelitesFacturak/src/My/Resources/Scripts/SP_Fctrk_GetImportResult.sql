CREATE PROCEDURE SP_Fctrk_GetImportResult
	@RFCEMISOR nvarchar(50),
	@UUID nvarchar(100)
AS
BEGIN
	SET NOCOUNT ON
	-- The import receipt of a received CFD: its row of the received CFDs' header table (@COMPROBANTEENC) with the
	-- result of its import (dbImportCFDXML).
	SELECT r.EmisorRFC, r.EmisorName, r.UUID, r.FolioSeries, r.FolioNumber, r.InvoiceDate, r.SubTotal, r.IVA, r.Total,
		i.IsValid, i.Imported, i.ResultMessage, i.CreationDate
	FROM @COMPROBANTEENC r LEFT OUTER JOIN dbImportCFDXML i ON i.UUID = r.UUID AND i.IsActive = 1
	WHERE r.NUM_DOC > 0 AND r.EmisorRFC = @RFCEMISOR AND r.UUID = @UUID
END
