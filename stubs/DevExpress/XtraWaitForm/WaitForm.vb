' Stand-in for DevExpress.XtraWaitForm.WaitForm: base of the "please wait" forms; caption/description setters.
Namespace DevExpress.XtraWaitForm
    Public Class WaitForm
        Inherits DevExpress.XtraEditors.XtraForm

        Public Sub New()
            FormBorderStyle = FormBorderStyle.None
        End Sub

        Public Overridable Sub SetCaption(caption As String)
            Text = caption
        End Sub

        Public Overridable Sub SetDescription(description As String)
        End Sub

        Public Overridable Sub ProcessCommand(cmd As [Enum], arg As Object)
        End Sub
    End Class
End Namespace
