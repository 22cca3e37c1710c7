' Stand-in for DevExpress.XtraEditors.XtraUserControl: a UserControl whose skin settings are held only.
Namespace DevExpress.XtraEditors
    Public Class XtraUserControl
        Inherits UserControl

        Public ReadOnly Property LookAndFeel As Object = New OptionBag()
        Public ReadOnly Property Appearance As Object = New OptionBag()
    End Class
End Namespace
