' The ticket lists' pre-invoice editor under CFDI 3.3 (xFEC500210, xFEC500213, xFEC500214_33): the same editor
' as xFEC500211.
Public Class xFEC500211_33
    Inherits xFEC500211
End Class
