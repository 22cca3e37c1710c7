' Stand-in helper (no DevExpress counterpart of its own): the dialog behind XtraMessageBox.Show(args) and XtraInputBox.
Imports System.Text.RegularExpressions

Namespace DevExpress.XtraEditors
    Friend NotInheritable Class XtraMessageDialog
        Friend Shared Function Run(caption As String, text As String, editor As Control, results As DialogResult(), defaultIndex As Integer, args As XtraMessageBoxArgs) As DialogResult
            Using f As New Form With {.Text = caption, .FormBorderStyle = FormBorderStyle.FixedDialog, .StartPosition = FormStartPosition.CenterScreen,
                                      .MinimizeBox = False, .MaximizeBox = False, .Width = 420, .AutoSize = True}
                Dim flow As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .FlowDirection = FlowDirection.TopDown, .AutoSize = True, .Padding = New Padding(10)}
                ' Markup becomes plain text (a br tag becomes a line break, and other tags are
                ' dropped), whatever AllowHtmlText holds, where DevExpress can render it.
                Dim plain = Regex.Replace(Regex.Replace(If(text, ""), "<br\s*/?>", vbCrLf, RegexOptions.IgnoreCase), "<[^>]+>", "")
                flow.Controls.Add(New Label With {.Text = plain, .AutoSize = True, .MaximumSize = New Size(380, 0)})
                If editor IsNot Nothing Then editor.Width = 380 : flow.Controls.Add(editor)
                Dim bar As New FlowLayoutPanel With {.AutoSize = True, .FlowDirection = FlowDirection.RightToLeft, .Width = 380}
                Dim buttons As New Dictionary(Of DialogResult, Button)
                For Each r In results
                    Dim b As New Button With {.Text = r.ToString(), .DialogResult = r}
                    buttons(r) = b
                    bar.Controls.Add(b)
                Next
                flow.Controls.Add(bar)
                f.Controls.Add(flow)
                If results.Length > defaultIndex Then f.AcceptButton = buttons(results(defaultIndex))
                If buttons.ContainsKey(DialogResult.Cancel) Then f.CancelButton = buttons(DialogResult.Cancel)
                args?.RaiseShowing(New XtraMessageShowingArgs(f, buttons))
                Return f.ShowDialog()
            End Using
        End Function
    End Class
End Namespace
