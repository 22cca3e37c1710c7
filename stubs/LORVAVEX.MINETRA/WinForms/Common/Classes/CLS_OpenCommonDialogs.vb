' Stands in for the maker's framework class LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_OpenCommonDialogs: small dialogs that ask
' the user for one value (a date, a text).
Namespace LORVAVEX.MINETRA.WinForms.Common.Classes
    Public Class CLS_OpenCommonDialogs
        ' A dialog with the prompt, the label and the input control, Aceptar and Cancelar.
        Private Shared Function Ask(prompt As String, label As String, input As Control) As Boolean
            Using f As New Form With {.Text = prompt, .Size = New Size(420, 150), .StartPosition = FormStartPosition.CenterParent, .FormBorderStyle = FormBorderStyle.FixedDialog,
                                      .MaximizeBox = False, .MinimizeBox = False}
                Dim panel As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .Padding = New Padding(8)}
                panel.Controls.Add(New Label With {.Text = label, .AutoSize = True, .Padding = New Padding(0, 6, 0, 0)})
                panel.Controls.Add(input)
                Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .Height = 36}
                Dim cancel As New Button With {.Text = "Cancelar", .DialogResult = DialogResult.Cancel}
                Dim ok As New Button With {.Text = "Aceptar", .DialogResult = DialogResult.OK}
                buttons.Controls.AddRange({cancel, ok})
                f.Controls.Add(panel) : f.Controls.Add(buttons)
                f.AcceptButton = ok : f.CancelButton = cancel
                Return f.ShowDialog() = DialogResult.OK
            End Using
        End Function

        ''' <summary>The date the user gives (today's to start with); Nothing when cancelled.</summary>
        Public Shared Function PerformDateParameterDialog(prompt As String, label As String) As Object
            Dim picker As New DateTimePicker With {.Format = DateTimePickerFormat.Short, .Value = Today, .Width = 200}
            If Not Ask(prompt, label, picker) Then Return Nothing
            Return picker.Value.Date
        End Function

        ''' <summary>The text the user gives (at most maxLength characters, defaultValue to start with); Nothing when cancelled.</summary>
        Public Shared Function PerformTextParameterDialog(prompt As String, label As String, maxLength As Integer, defaultValue As String) As String
            Dim box As New TextBox With {.Text = If(defaultValue, ""), .Width = 200}
            If maxLength > 0 Then box.MaxLength = maxLength
            If Not Ask(prompt, label, box) Then Return Nothing
            Return box.Text
        End Function
    End Class
End Namespace
