IF OBJECT_ID('dbInvoiceControl') IS NULL
BEGIN
    CREATE TABLE dbInvoiceControl (
        Serie nvarchar(25) NOT NULL,
        Folio nvarchar(40) NOT NULL,
        CreationDate datetime NOT NULL,
        RFCEmisor nvarchar(13) NOT NULL,
        IsProcessed bit NOT NULL DEFAULT 0
    )
END
