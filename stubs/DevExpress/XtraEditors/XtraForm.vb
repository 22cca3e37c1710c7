' Stand-in for DevExpress.XtraEditors.XtraForm: a skinnable form; here a plain Form whose skin settings are held only.
Namespace DevExpress.XtraEditors
    Public Class XtraForm
        Inherits Form

        Public ReadOnly Property LookAndFeel As Object = New OptionBag()
        Public ReadOnly Property Appearance As Object = New OptionBag()
        Public ReadOnly Property IconOptions As Object = New OptionBag()

        ' A dialog disposed while shown ends as if closed: Mono's Dispose alone leaves the forms behind it disabled.
        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing AndAlso Modal AndAlso Visible Then Close()
            MyBase.Dispose(disposing)
        End Sub
    End Class
End Namespace
