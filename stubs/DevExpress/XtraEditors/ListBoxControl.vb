' Stand-in for DevExpress.XtraEditors.ListBoxControl: a list box (items or a data source).
Namespace DevExpress.XtraEditors
    Public Class ListBoxControl
        Inherits ListBox

        Public ReadOnly Property Appearance As Object = New OptionBag()
        Public ReadOnly Property LookAndFeel As Object = New OptionBag()
        Public Property StyleController As Object

    End Class
End Namespace
