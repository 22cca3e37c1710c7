' Stand-in for DevExpress.Data.SelectionChangedEventArgs: the selected rows of a view changed.
Namespace DevExpress.Data
    Public Class SelectionChangedEventArgs
        Inherits EventArgs

        Public Property Action As System.ComponentModel.CollectionChangeAction = System.ComponentModel.CollectionChangeAction.Refresh
    End Class
End Namespace
