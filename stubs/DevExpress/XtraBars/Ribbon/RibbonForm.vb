' Stand-in for DevExpress.XtraBars.Ribbon.RibbonForm: a form with a ribbon (and status bar) on top.
Namespace DevExpress.XtraBars.Ribbon
    Public Class RibbonForm
        Inherits DevExpress.XtraEditors.XtraForm

        Public Property Ribbon As RibbonControl
        Public Property StatusBar As RibbonStatusBar
        Public Property AllowFormGlass As DevExpress.Utils.DefaultBoolean
        Public Property RibbonVisibility As Object
    End Class
End Namespace
