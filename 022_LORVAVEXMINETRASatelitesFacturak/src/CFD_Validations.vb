''' <summary>
''' Steps of the received-CFDI verification, as CLS_ImportCFDBAL.SetVerificationStatus takes them
''' (8: the result was sent to the supplier, column IsResultSent).
''' </summary>
Public Enum CFD_Validations As Short
    ResultSupplierSendFlag = 8
End Enum
