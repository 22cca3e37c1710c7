' Stand-in for DevExpress.XtraWizard.WelcomeWizardPage: the first step, with an introduction.
Namespace DevExpress.XtraWizard
    Public Class WelcomeWizardPage
        Inherits BaseWizardPage

        Public Property IntroductionText As String = ""
        Public Property ProceedText As String = ""
    End Class
End Namespace
