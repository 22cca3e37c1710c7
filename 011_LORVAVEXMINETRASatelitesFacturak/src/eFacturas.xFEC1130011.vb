Partial Public Class xFEC1130011

    Inherits MINETRA.WinForms.eBookGeneralRibbonForm
End Class
