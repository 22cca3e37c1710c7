' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ProductInfo.
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
    Public Class CLS_ProductInfo
        Public Property Name As String = ""
        Public Property Code As String = ""
        Public Property BarCode As String = ""
        Public Property ClaveProdServ As String = ""
        Public Property ClaveUnidad As String = ""
        Public Property MeasureUnit As String = ""
        Public Property Price As Decimal
        Public Property AccountNumber As String = ""
        Public Property Descuento As String = ""
        Public Property Id As Integer
        Public Property RFCProveedor As String = ""
        Public Property ObjetoImpuesto As String = ""
        Public Property Tax As String = ""
        Public Property CategoryId As Integer
        Public Property Description As String = ""
    End Class
End Namespace
