' Stand-in for DevExpress.XtraEditors.SplitterControl: a splitter between docked controls.
Namespace DevExpress.XtraEditors
    Public Class SplitterControl
        Inherits Splitter

        Public ReadOnly Property Appearance As Object = New OptionBag()
        Public ReadOnly Property LookAndFeel As Object = New OptionBag()
    End Class
End Namespace
