' Stand-in for DevExpress.XtraBars.Ribbon.RibbonForm: a form with a ribbon (and status bar) on top.
Namespace DevExpress.XtraBars.Ribbon
    Public Class RibbonForm
        Inherits DevExpress.XtraEditors.XtraForm

        Public Property Ribbon As RibbonControl
        Public Property StatusBar As RibbonStatusBar
    End Class
End Namespace
