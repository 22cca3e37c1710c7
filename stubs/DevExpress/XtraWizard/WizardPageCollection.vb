' Stand-in for DevExpress.XtraWizard.WizardPageCollection: the steps of a wizard, in order.
Namespace DevExpress.XtraWizard
    Public Class WizardPageCollection
        Inherits System.Collections.ObjectModel.Collection(Of BaseWizardPage)

        Public Sub AddRange(pages As BaseWizardPage())
            For Each p In pages
                Add(p)
            Next
        End Sub
    End Class
End Namespace
