' Stand-in for DevExpress.XtraEditors.PanelControl: a container panel.
Namespace DevExpress.XtraEditors
    Public Class PanelControl
        Inherits Panel
        Implements System.ComponentModel.ISupportInitialize

        ' The designers bracket their settings with BeginInit/EndInit; nothing waits for them here.
        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub

        Public ReadOnly Property Appearance As Object = New OptionBag()
        Public ReadOnly Property LookAndFeel As Object = New OptionBag()
        Public Shadows Property BorderStyle As DevExpress.XtraEditors.Controls.BorderStyles
    End Class
End Namespace
