''' <summary>
''' Pendientes is zero, so an unset value reads as pending.
''' </summary>
Public Enum eImportStatusCFD
    Pendientes = 0
    ConError = 1
End Enum
