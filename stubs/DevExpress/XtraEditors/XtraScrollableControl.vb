' Stand-in for DevExpress.XtraEditors.XtraScrollableControl: a panel that scrolls its content.
Namespace DevExpress.XtraEditors
    Public Class XtraScrollableControl
        Inherits Panel

        Public ReadOnly Property Appearance As Object = New OptionBag()
        Public ReadOnly Property LookAndFeel As Object = New OptionBag()

        Public Sub New()
            AutoScroll = True
        End Sub
    End Class
End Namespace
