' Stand-in for DevExpress.XtraRichEdit.UI.EditingBar: the toolbar of the rich-edit commands.
Namespace DevExpress.XtraRichEdit.UI
    Public Class EditingBar
        Inherits DevExpress.XtraBars.Bar

        Public Property Control As RichEditControl
    End Class
End Namespace
