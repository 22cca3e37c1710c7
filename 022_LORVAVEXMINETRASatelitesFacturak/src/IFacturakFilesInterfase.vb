''' <summary>
''' Contract for file-driven invoice processing: implementers read a CLS_FileInfo whole or section
''' by section, run the invoice batch, and move processed or failed files away.
''' </summary>
Public Interface IFacturakFilesInterfase
    Sub ProcessFacturas()
    Function GetInfoFromFile(FileInfo As CLS_FileInfo) As Integer
    'Para Archivos Generales de Importación
    Sub GetInfoHeaderFromFile(FileInfo As CLS_FileInfo)
    Sub GetInfoDetailsFromFile(FileInfo As CLS_FileInfo)
    Sub GetInfoCCEFromFile(FileInfo As CLS_FileInfo)
    Sub RelocateSourceFilesTo(FileInfo As CLS_FileInfo)
    Sub RelocateErrorFilesTo(FileInfo As CLS_FileInfo)
End Interface
