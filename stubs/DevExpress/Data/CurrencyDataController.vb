' Stand-in for DevExpress.Data.CurrencyDataController: the switch that lets bound data be changed from worker
' threads without the data layer's cross-thread check (held only: the stand-in grid makes no such check).
Namespace DevExpress.Data
    Public Class CurrencyDataController
        Public Shared Property DisableThreadingProblemsDetection As Boolean
    End Class
End Namespace
