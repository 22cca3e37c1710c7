' Stand-in for DevExpress.XtraEditors.PanelControl: a container panel.
Namespace DevExpress.XtraEditors
    Public Class PanelControl
        Inherits Panel

        Public ReadOnly Property Appearance As Object = New OptionBag()
        Public ReadOnly Property LookAndFeel As Object = New OptionBag()
        Public Shadows Property BorderStyle As DevExpress.XtraEditors.Controls.BorderStyles
    End Class
End Namespace
