' Stand-in for DevExpress.XtraEditors.DXErrorProvider.DXErrorProvider: shows an error icon and text next to a control.
Namespace DevExpress.XtraEditors.DXErrorProvider
    Public Class DXErrorProvider
        Inherits ErrorProvider

        Public Sub New()
        End Sub

        Public Sub New(container As System.ComponentModel.IContainer)
            MyBase.New(container)
        End Sub

        Public Overloads Sub SetError(control As Control, text As String, errorType As Object)
            SetError(control, text)
        End Sub

    End Class
End Namespace
