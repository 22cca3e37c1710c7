' Stands in for the licence web service's data class LORVAVEX.MINETRA.CoreFoundation.MinetraLicenseService.CLS_FoliosControlInfo: a
' movement of a licence's stamping folios (a download is a credit, a return a charge).
Namespace LORVAVEX.MINETRA.CoreFoundation.MinetraLicenseService
    Public Class CLS_FoliosControlInfo
        Public Property IdLicencia As String = ""
        Public Property DescLicencia As String = ""
        Public Property IdProducto As Integer
        Public Property DescProducto As String = ""
        Public Property Cargo As Decimal
        Public Property Credito As Decimal
        Public Property Referencia As String = ""
        Public Property Origen As String = ""
        Public Property UsrMovimiento As String = ""
        Public Property OrderId As String = ""
    End Class
End Namespace
