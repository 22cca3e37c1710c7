' Stand-in helper for the rich-edit bar buttons (DevExpress's command bar items): a bar button acting on a RichEditControl.
Namespace DevExpress.XtraRichEdit.UI
    Public MustInherit Class RichEditCommandItem
        Inherits DevExpress.XtraBars.BarButtonItem

        Public Property Control As RichEditControl

        Public Sub New()
            AddHandler ItemClick, Sub() If Control IsNot Nothing Then Execute(Control)
        End Sub

        Protected MustOverride Sub Execute(box As RichEditControl)
    End Class
End Namespace
