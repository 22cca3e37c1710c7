' Stand-in for DevExpress.XtraEditors.XtraMessageShowingArgs: lets a handler change the dialog's buttons before it shows.
Namespace DevExpress.XtraEditors
    Public Class XtraMessageShowingArgs
        Inherits EventArgs

        Public ReadOnly Property Form As Form
        Public ReadOnly Property Buttons As Dictionary(Of DialogResult, Button)

        Public Sub New(form As Form, buttons As Dictionary(Of DialogResult, Button))
            Me.Form = form
            Me.Buttons = buttons
        End Sub
    End Class
End Namespace
