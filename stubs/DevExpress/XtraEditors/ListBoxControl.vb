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

        ' A data-bound list keeps an item selected (the first) when its display or value member is set after its data source.
        Protected Overrides Sub OnValueMemberChanged(e As EventArgs)
            MyBase.OnValueMemberChanged(e)
            If SelectedIndex < 0 AndAlso DataSource IsNot Nothing AndAlso Items.Count > 0 Then SelectedIndex = 0
        End Sub

        Protected Overrides Sub OnDisplayMemberChanged(e As EventArgs)
            MyBase.OnDisplayMemberChanged(e)
            If SelectedIndex < 0 AndAlso DataSource IsNot Nothing AndAlso Items.Count > 0 Then SelectedIndex = 0
        End Sub

    End Class
End Namespace
