' Stand-in for DevExpress.XtraWizard.WizardPageValidatingEventArgs: lets a page refuse to be left (Valid False, ErrorText).
Namespace DevExpress.XtraWizard
    Public Class WizardPageValidatingEventArgs
        Inherits EventArgs

        Public Property Valid As Boolean = True
        Public Property ErrorText As String = ""
        Public Property ErrorIconType As MessageBoxIcon = MessageBoxIcon.Error
        Public ReadOnly Property Direction As Direction

        Public Sub New(direction As Direction)
            Me.Direction = direction
        End Sub
    End Class
End Namespace
