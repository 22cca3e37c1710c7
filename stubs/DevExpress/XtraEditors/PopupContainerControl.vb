' Stand-in for DevExpress.XtraEditors.PopupContainerControl: a panel shown as the drop-down of a popup container editor.
Namespace DevExpress.XtraEditors
    Public Class PopupContainerControl
        Inherits Panel

        Public Property OwnerEdit As PopupContainerEdit
    End Class
End Namespace
