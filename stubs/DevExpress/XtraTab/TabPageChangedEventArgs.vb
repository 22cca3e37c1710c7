' Stand-in for DevExpress.XtraTab.TabPageChangedEventArgs: the page shown before and now.
Namespace DevExpress.XtraTab
    Public Class TabPageChangedEventArgs
        Inherits EventArgs

        Public ReadOnly Property PrevPage As XtraTabPage
        Public ReadOnly Property Page As XtraTabPage

        Public Sub New(prevPage As XtraTabPage, page As XtraTabPage)
            Me.PrevPage = prevPage : Me.Page = page
        End Sub
    End Class
End Namespace
