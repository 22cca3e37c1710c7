' Stand-in for DevExpress.XtraEditors.ListBoxControl: a list box (items or a data source).
Namespace DevExpress.XtraEditors
    Public Class ListBoxControl
        Inherits ListBox
        Implements System.ComponentModel.ISupportInitialize

        ' The designers bracket their settings with BeginInit/EndInit; nothing waits for them here.
        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub

        Public ReadOnly Property Appearance As Object = New OptionBag()
        Public ReadOnly Property LookAndFeel As Object = New OptionBag()
        Public Property StyleController As Object

    End Class
End Namespace
