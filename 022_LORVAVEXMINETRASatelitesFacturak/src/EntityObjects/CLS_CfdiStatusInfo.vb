' Holds a CFDI status result: issuer and receiver RFC, total, UUID and status fields, every one
' kept as a string, Total included.
Namespace EntityObjects
Public Class CLS_CfdiStatusInfo
    Public Property RfcEmisor As String
    Public Property RfcReceptor As String
    Public Property Total As String
    Public Property UUID As String
    Public Property CodigoEstatus As String
    Public Property EsCancelable As String
    Public Property Estado As String
    Public Property EstatusCancelacion As String

End Class
End Namespace
