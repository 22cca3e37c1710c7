''' <summary>
''' The cached report component of Rpt_Fctrk_CFDsListado.rpt that xFEP130010's designer sites, under
''' this program's namespace; the report component itself is the forms' one.
''' </summary>
Public Class CachedRpt_Fctrk_CFDsListado
    Inherits eFacturasWinForms.CachedRpt_Fctrk_CFDsListado
End Class
