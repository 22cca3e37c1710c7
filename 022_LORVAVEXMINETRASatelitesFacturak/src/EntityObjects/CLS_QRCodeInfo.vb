' Stores one QR code as a byte array, linked by ComprobanteId and ComprobanteBookId and typed by a
' CLS_ComprobanteInfo.eCFDDirection value. FieldName gives the matching column names, with ID
' being "num_doc".
Namespace EntityObjects
    Public Class CLS_QRCodeInfo
        Public Property Id As Integer
        Public Property ComprobanteId As Integer
        Public Property ComprobanteBookId As Integer
        Public Property Direction As CLS_ComprobanteInfo.eCFDDirection
        Public Property QRCode As Byte()


        Public Class FieldName
            Public Const ID As String = "num_doc"
            Public Const ComprobanteId As String = "ComprobanteId"
            Public Const ComprobanteBookId As String = "ComprobanteBookId"
            Public Const Direction As String = "Direction"
            Public Const QRCode As String = "QRCode"
        End Class
    End Class
End Namespace
