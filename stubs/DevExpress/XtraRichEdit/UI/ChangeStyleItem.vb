' Stand-in for DevExpress.XtraRichEdit.UI.ChangeStyleItem: a bar editor choosing the paragraph style (held only).
Namespace DevExpress.XtraRichEdit.UI
    Public Class ChangeStyleItem
        Inherits DevExpress.XtraBars.BarEditItem
    End Class
End Namespace
