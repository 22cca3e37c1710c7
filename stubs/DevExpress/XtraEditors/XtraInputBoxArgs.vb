' Stand-in for DevExpress.XtraEditors.XtraInputBoxArgs: prompt, editor and default answer of an input dialog.
Namespace DevExpress.XtraEditors
    Public Class XtraInputBoxArgs
        Inherits XtraMessageBoxArgs

        Public Property Prompt As String = ""
        Public Property Editor As BaseEdit
        Public Property DefaultResponse As Object

        Public Sub New()
            Buttons = {DialogResult.OK, DialogResult.Cancel}
        End Sub
    End Class
End Namespace
