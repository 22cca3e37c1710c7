Partial Class xFEC670011
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

End Class
