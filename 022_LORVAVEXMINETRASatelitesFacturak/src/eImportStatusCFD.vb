''' <summary>
''' Pendientes is zero, so an unset value reads as pending.
''' </summary>
Public Enum eImportStatusCFD
    Pendientes = 0
    ConError = 1
    ' The verification step that marks a CFD imported (step 7 of SetVerificationStatus), and no status filter at all
    Importado = 7
    ' The verification step that records the result sent back to the supplier (step 8 of SetVerificationStatus, IsResultSent)
    ResultadoEnviado = 8
    ALL = -1
End Enum
