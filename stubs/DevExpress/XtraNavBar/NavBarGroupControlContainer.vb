' Stand-in for DevExpress.XtraNavBar.NavBarGroupControlContainer: the panel holding a nav bar group's own controls.
Namespace DevExpress.XtraNavBar
    Public Class NavBarGroupControlContainer
        Inherits Panel

        Public ReadOnly Property Appearance As Object = New OptionBag()
    End Class
End Namespace
