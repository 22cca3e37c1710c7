IF OBJECT_ID('dbFilesProcessed') IS NULL
BEGIN
    CREATE TABLE dbFilesProcessed (
        ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
        fileName nvarchar(260) NULL,
        fileNameEnc nvarchar(400) NULL,
        fileNameDet nvarchar(400) NULL,
        fileNameCCE nvarchar(400) NULL,
        isProcessed bit NOT NULL DEFAULT 0,
        IsGenerated bit NOT NULL DEFAULT 0,
        IsSaved bit NOT NULL DEFAULT 0,
        IsSend bit NOT NULL DEFAULT 0,
        ID_Operation int NOT NULL DEFAULT 0,
        ID_Comprobante int NOT NULL DEFAULT 0,
        Error bit NOT NULL DEFAULT 0,
        ErrorMessage nvarchar(max) NULL,
        fecha datetime NULL,
        FolioSerie nvarchar(25) NULL,
        FolioNumber int NOT NULL DEFAULT 0,
        status nvarchar(5) NOT NULL DEFAULT '',
        iva decimal(18,6) NOT NULL DEFAULT 0,
        total decimal(18,6) NOT NULL DEFAULT 0
    )
END
