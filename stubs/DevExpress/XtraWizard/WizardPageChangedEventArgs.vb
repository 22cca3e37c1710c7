' Stand-in for DevExpress.XtraWizard.WizardPageChangedEventArgs: the page now shown and the one before.
Namespace DevExpress.XtraWizard
    Public Class WizardPageChangedEventArgs
        Inherits EventArgs

        Public ReadOnly Property PrevPage As BaseWizardPage
        Public ReadOnly Property Page As BaseWizardPage
        Public ReadOnly Property Direction As Direction

        Public Sub New(prevPage As BaseWizardPage, page As BaseWizardPage, direction As Direction)
            Me.PrevPage = prevPage : Me.Page = page : Me.Direction = direction
        End Sub
    End Class
End Namespace
