' Stand-in for DevExpress.XtraTab.TabPageChangingEventArgs: the page about to be shown; Cancel keeps the current one.
Namespace DevExpress.XtraTab
    Public Class TabPageChangingEventArgs
        Inherits System.ComponentModel.CancelEventArgs

        Public ReadOnly Property PrevPage As XtraTabPage
        Public ReadOnly Property Page As XtraTabPage

        Public Sub New(prevPage As XtraTabPage, page As XtraTabPage)
            Me.PrevPage = prevPage : Me.Page = page
        End Sub
    End Class
End Namespace
