' Stand-in for DevExpress.XtraEditors.XtraInputBox: asks the user for a value in a modal dialog; Nothing when cancelled.
Namespace DevExpress.XtraEditors
    Public NotInheritable Class XtraInputBox
        Public Shared Function Show(args As XtraInputBoxArgs) As Object
            Dim editor As BaseEdit = If(args.Editor, New TextEdit())
            editor.EditValue = args.DefaultResponse
            If XtraMessageDialog.Run(args.Caption, args.Prompt, editor, args.Buttons, args.DefaultButtonIndex, args) = DialogResult.OK Then Return editor.EditValue
            Return Nothing
        End Function

        Public Shared Function Show(prompt As String, title As String, defaultResponse As String) As String
            Dim r = Show(New XtraInputBoxArgs With {.Prompt = prompt, .Caption = title, .DefaultResponse = defaultResponse})
            Return If(r Is Nothing, Nothing, r.ToString())
        End Function
    End Class
End Namespace
