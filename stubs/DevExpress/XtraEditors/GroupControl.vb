' Stand-in for DevExpress.XtraEditors.GroupControl: a container with a caption.
Namespace DevExpress.XtraEditors
    Public Class GroupControl
        Inherits GroupBox
        Implements System.ComponentModel.ISupportInitialize

        ' The designers bracket their settings with BeginInit/EndInit; nothing waits for them here.
        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub

        Public ReadOnly Property Appearance As Object = New OptionBag()
        Public ReadOnly Property AppearanceCaption As Object = New OptionBag()
        Public ReadOnly Property LookAndFeel As Object = New OptionBag()
        Public Property ShowCaption As Boolean = True
        Public Property GroupStyle As Object
        Public Property BorderStyle As DevExpress.XtraEditors.Controls.BorderStyles
    End Class
End Namespace
