' Stand-in for DevExpress.XtraEditors.Repository.RepositoryItemPopupBase: settings of an editor with a drop-down.
Namespace DevExpress.XtraEditors.Repository
    Public Class RepositoryItemPopupBase
        Inherits RepositoryItemButtonEdit

        Public Event Popup As EventHandler
        Public Event CloseUp As EventHandler
        Public Event QueryPopUp As System.ComponentModel.CancelEventHandler

        Public Sub New()
            Buttons(0).Kind = Controls.ButtonPredefines.Combo
        End Sub
    End Class
End Namespace
