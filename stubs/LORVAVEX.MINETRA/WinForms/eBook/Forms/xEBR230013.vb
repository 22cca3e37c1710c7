' Stands in for the maker's framework form LORVAVEX.MINETRA.WinForms.eBook.Forms.xEBR230013: asks a report's questions (one
' box a question, with its prompt and default value) and gives the answers by the questions' names.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace LORVAVEX.MINETRA.WinForms.eBook.Forms
    Public Class xEBR230013
        Inherits Form

        Private ReadOnly Panel As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 2, .AutoScroll = True}
        Private ReadOnly Boxes As New Dictionary(Of CLS_ReportQuestionInfo, TextBox)
        Private _questions As List(Of CLS_ReportQuestionInfo)

        Public Sub New()
            Size = New Size(480, 300)
            StartPosition = FormStartPosition.CenterParent
            Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .Height = 36}
            Dim cancel As New Button With {.Text = "Cancelar", .DialogResult = DialogResult.Cancel}
            Dim ok As New Button With {.Text = "Aceptar"}
            AddHandler ok.Click, AddressOf Accept
            buttons.Controls.AddRange({cancel, ok})
            Controls.Add(Panel)
            Controls.Add(buttons)
            AcceptButton = ok
            CancelButton = cancel
        End Sub

        Public Property ReportQuestions As List(Of CLS_ReportQuestionInfo)
            Get
                Return _questions
            End Get
            Set(value As List(Of CLS_ReportQuestionInfo))
                _questions = value
                Panel.Controls.Clear()
                Boxes.Clear()
                For Each q In If(value, New List(Of CLS_ReportQuestionInfo))
                    Dim box As New TextBox With {.Text = q.DefaultValue, .Width = 260, .ReadOnly = q.SoloLectura = "S" OrElse q.SoloLectura = "True"}
                    Panel.Controls.Add(New Label With {.Text = If(q.FilterPrompt <> "", q.FilterPrompt, q.FilterName), .AutoSize = True})
                    Panel.Controls.Add(box)
                    Boxes(q) = box
                Next
            End Set
        End Property

        ' A required question must be answered before the dialog closes.
        Private Sub Accept(sender As Object, e As EventArgs)
            Dim missing = Boxes.FirstOrDefault(Function(kv) IsRequired(kv.Key) AndAlso kv.Value.Text.Trim() = "")
            If missing.Key IsNot Nothing Then
                MessageBox.Show(String.Format("Falta capturar {0}.", If(missing.Key.FilterPrompt <> "", missing.Key.FilterPrompt, missing.Key.FilterName)), Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                missing.Value.Focus()
                Return
            End If
            DialogResult = DialogResult.OK
        End Sub

        Private Shared Function IsRequired(q As CLS_ReportQuestionInfo) As Boolean
            Return {"S", "SI", "TRUE", "1"}.Contains(If(q.Obligatorio, "").Trim().ToUpperInvariant())
        End Function

        ''' <summary>The answers by question name (FilterName, any case).</summary>
        Public Function GetAnswers() As Hashtable
            Dim result As New Hashtable(StringComparer.OrdinalIgnoreCase)
            For Each kv In Boxes
                result(kv.Key.FilterName) = kv.Value.Text
            Next
            Return result
        End Function
    End Class
End Namespace
