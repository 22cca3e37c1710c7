' Stand-in for DevExpress.XtraEditors.SplitGroupPanel: one side of a SplitContainerControl.
Namespace DevExpress.XtraEditors
    Public Class SplitGroupPanel
        Inherits Panel

        Public Property ShowCaption As Boolean
        Public Shadows Property Text As String
        Public ReadOnly Property Appearance As Object = New OptionBag()
        Public ReadOnly Property AppearanceCaption As Object = New OptionBag()
    End Class
End Namespace
