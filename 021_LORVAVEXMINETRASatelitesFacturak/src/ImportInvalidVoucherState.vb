' The verification steps of an imported CFD that CLS_ImportCFD records through CLS_ImportCFDBAL.SetVerificationStatus.
Public Enum ImportInvalidVoucherState As Short
    ' PASO 8.- ACK enviado del CFD (column IsResultSent)
    SentResponse = 8
End Enum
