' Stand-in for DevExpress.XtraEditors.Repository.RepositoryItemPopupBase: settings of an editor with a drop-down.
Namespace DevExpress.XtraEditors.Repository
    Public Class RepositoryItemPopupBase
        Inherits RepositoryItemButtonEdit

        Public Property PopupSizeable As Boolean
        Public Property ShowPopupShadow As Boolean = True
        Public Property PopupFormMinSize As Size
        Public Property PopupFormSize As Size
        Public Property CloseOnOuterMouseClick As Boolean = True
        Public ReadOnly Property AppearanceDropDownHeader As Object = New OptionBag()
        Public Event Popup As EventHandler
        Public Event CloseUp As EventHandler
        Public Event QueryPopUp As System.ComponentModel.CancelEventHandler

        Public Sub New()
            Buttons(0).Kind = Controls.ButtonPredefines.Combo
        End Sub
    End Class
End Namespace
