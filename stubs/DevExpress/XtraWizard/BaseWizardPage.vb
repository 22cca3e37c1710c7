' Stand-in for DevExpress.XtraWizard.BaseWizardPage: a step of a WizardControl; Visible False leaves it out of the steps.
Namespace DevExpress.XtraWizard
    Public Class BaseWizardPage
        Inherits Panel

        Private _inWizard As Boolean = True
        Public Property AllowNext As Boolean = True
        Public Property AllowBack As Boolean = True
        Public Property AllowCancel As Boolean = True
        Public Property AllowFinish As Boolean = True
        Public Event PageValidating As EventHandler(Of WizardPageValidatingEventArgs)
        Public Event PageCommit As EventHandler
        Public Event PageInit As EventHandler
        Public Event PageRollback As EventHandler

        Public Shadows Property Visible As Boolean
            Get
                Return _inWizard
            End Get
            Set(value As Boolean)
                _inWizard = value
                TryCast(Parent, WizardControl)?.UpdateButtons()
            End Set
        End Property

        ' Every page is made with the wizard (its controls load with the form, as the screens read them); the shown one is on top.
        Friend Sub Display(show As Boolean)
            MyBase.Visible = True
            If show Then BringToFront()
        End Sub

        Friend Function Validate(direction As Direction) As WizardPageValidatingEventArgs
            Dim e As New WizardPageValidatingEventArgs(direction)
            RaiseEvent PageValidating(Me, e)
            Return e
        End Function

        Friend Sub Commit()
            RaiseEvent PageCommit(Me, EventArgs.Empty)
        End Sub

        Friend Sub Init()
            RaiseEvent PageInit(Me, EventArgs.Empty)
        End Sub

        Friend Sub Rollback()
            RaiseEvent PageRollback(Me, EventArgs.Empty)
        End Sub
    End Class
End Namespace
