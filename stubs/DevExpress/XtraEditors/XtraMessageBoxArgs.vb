' Stand-in for DevExpress.XtraEditors.XtraMessageBoxArgs: caption, text and buttons of a message dialog.
Namespace DevExpress.XtraEditors
    Public Class XtraMessageBoxArgs
        Public Property Caption As String = ""
        Public Property Text As String = ""
        Public Property Buttons As DialogResult() = {DialogResult.OK}
        Public Property DefaultButtonIndex As Integer
        ''' <summary>
        ''' Run does not read this and always strips tags, unlike DevExpress.
        ''' </summary>
        Public Property AllowHtmlText As DevExpress.Utils.DefaultBoolean = DevExpress.Utils.DefaultBoolean.Default
        Public Event Showing As EventHandler(Of XtraMessageShowingArgs)

        Friend Sub RaiseShowing(e As XtraMessageShowingArgs)
            RaiseEvent Showing(Me, e)
        End Sub
    End Class
End Namespace
