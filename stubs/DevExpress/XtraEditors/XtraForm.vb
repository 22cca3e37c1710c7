' Stand-in for DevExpress.XtraEditors.XtraForm: a skinnable form; here a plain Form whose skin settings are held only.
Namespace DevExpress.XtraEditors
    Public Class XtraForm
        Inherits Form

        Public ReadOnly Property LookAndFeel As Object = New OptionBag()
        Public ReadOnly Property Appearance As Object = New OptionBag()
        Public ReadOnly Property IconOptions As Object = New OptionBag()
    End Class
End Namespace
