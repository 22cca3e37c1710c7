' Stand-in for DevExpress.XtraWizard.CompletionWizardPage: the last step, with a closing text.
Namespace DevExpress.XtraWizard
    Public Class CompletionWizardPage
        Inherits BaseWizardPage

        Public Property FinishText As String = ""
        Public Property ProceedText As String = ""
    End Class
End Namespace
