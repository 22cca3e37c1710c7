''' <summary>
''' A collection status of the book "Estatus Cobranza" (num_doc, Name, Description).
''' </summary>
Public Class CLS_EstatusCobranzaInfo
    Public Property Id As Integer
    Public Property Name As String
    Public Property Description As String
End Class
