CREATE PROCEDURE GetFolAct
	@CVE_BLOQ int
AS
BEGIN
	SET NOCOUNT ON
	-- The next document number of a book (its folio counter in the catalogue).
	SELECT FOL_ACT FROM dbCONF_BLOQ WHERE CVE_BLOQ = @CVE_BLOQ
END
