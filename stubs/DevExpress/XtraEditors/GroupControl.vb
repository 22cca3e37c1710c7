' Stand-in for DevExpress.XtraEditors.GroupControl: a container with a caption.
Namespace DevExpress.XtraEditors
    Public Class GroupControl
        Inherits GroupBox

        Public ReadOnly Property Appearance As Object = New OptionBag()
        Public ReadOnly Property AppearanceCaption As Object = New OptionBag()
        Public ReadOnly Property LookAndFeel As Object = New OptionBag()
        Public Property ShowCaption As Boolean = True
        Public Property GroupStyle As Object
        Public Property BorderStyle As DevExpress.XtraEditors.Controls.BorderStyles
    End Class
End Namespace
