' Stand-in for DevExpress.XtraNavBar.NavBarLinkEventArgs: the nav bar link clicked.
Namespace DevExpress.XtraNavBar
    Public Class NavBarLinkEventArgs
        Inherits EventArgs

        Public ReadOnly Property Link As NavBarItemLink

        Public Sub New(link As NavBarItemLink)
            Me.Link = link
        End Sub
    End Class
End Namespace
