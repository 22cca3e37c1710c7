' Stand-in for DevExpress.XtraWizard.WizardPageChangingEventArgs: the page about to be shown (Page may be replaced; Cancel stays).
Namespace DevExpress.XtraWizard
    Public Class WizardPageChangingEventArgs
        Inherits System.ComponentModel.CancelEventArgs

        Public ReadOnly Property PrevPage As BaseWizardPage
        Public Property Page As BaseWizardPage
        Public ReadOnly Property Direction As Direction

        Public Sub New(prevPage As BaseWizardPage, page As BaseWizardPage, direction As Direction)
            Me.PrevPage = prevPage : Me.Page = page : Me.Direction = direction
        End Sub
    End Class
End Namespace
