Imports DevExpress.XtraCharts
Imports DevExpress.XtraEditors
Imports DevExpress.XtraLayout
Imports LORVAVEX.MINETRA.eFacturas.Core
Imports System.Net.Mail
Imports LORVAVEX.MINETRA.Satelites.Facturak.CFDLib

Partial Public Class xFEC640110

    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

End Class
