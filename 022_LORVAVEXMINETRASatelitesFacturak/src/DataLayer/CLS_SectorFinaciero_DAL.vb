Namespace DataLayer
''' <summary>
''' Book name only. The class defines no data-access methods.
''' </summary>
Public Class CLS_SectorFinaciero_DAL
    Public Const BookName As String = "Retencion_SectorFinanciero"
End Class
End Namespace
