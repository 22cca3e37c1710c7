' Stand-in for DevExpress.XtraWizard.WizardPage: an interior step with a title and a description.
Namespace DevExpress.XtraWizard
    Public Class WizardPage
        Inherits BaseWizardPage

        Public Property DescriptionText As String = ""
    End Class
End Namespace
