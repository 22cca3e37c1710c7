' Stands in for the Crystal-generated cached-report component of Rpt_Fctrk_CFDsListado.rpt (eFacturasWinForms designer component).
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource

Namespace Global.LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms
    Public Class CachedRpt_Fctrk_CFDsListado
        Inherits System.ComponentModel.Component
        Implements ICachedReport

        Public Property IsCacheable As Boolean = True Implements ICachedReport.IsCacheable
        Public Property ShareDBLogonInfo As Boolean Implements ICachedReport.ShareDBLogonInfo
        Public Property CacheTimeOut As TimeSpan = CachedReportConstants.DEFAULT_TIMEOUT Implements ICachedReport.CacheTimeOut

        ''' <summary>A new report document for Rpt_Fctrk_CFDsListado, sited like this component.</summary>
        Public Function CreateReport() As ReportDocument Implements ICachedReport.CreateReport
            ' This returns an empty ReportDocument with no report loaded, where the generated
            ' component returns a new instance of the typed report class.
            Return New ReportDocument() With {.Site = Site}
        End Function

        Public Function GetCustomizedCacheKey(request As CrystalDecisions.Shared.RequestContext) As String Implements ICachedReport.GetCustomizedCacheKey
            Return Nothing
        End Function
    End Class
End Namespace
